''' <summary>
''' Windows form that works an HF RFID reader through fc.RFID: it reads a tag's UID once or over and
''' over, shows reader version info, and reads or writes one data block in the mode picked in
''' cbReadWriteBox. TagView's selected index becomes fc.HF_Reader_Typ, which picks the tag-block
''' calls or the Mifare calls, sets the data length and enables the Mifare menus. Each RFID button
''' handler disables all three RFID buttons, calls CheckReaderCTS, and turns the buttons back on in
''' Finally. Progress and errors are logged to ListBox1, mostly through InfoAdd. The continuous read
''' loop pumps events, so unchecking cbConti, Exit or closing the form ends it.
''' </summary>
Public Class frmHF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only while ReadTransponder is running the read button's handler.
    ''' </summary>
    Public IsKeyAction As Boolean
    ''' <summary>
    ''' Set on each failed read pass; True only when the last error ID was -1039 or -1030.
    ''' </summary>
    Dim IsRefreshRFID As Boolean = False

#Region "Sub InfoAdd"
    Sub InfoAdd(ByVal Value As String)
        Try
            ' Empty messages are dropped. At 1000 entries the whole log is cleared before the new
            ' line is added.
            If Value = "" Or Len(Value) = 0 Then Exit Sub
            If ListBox1.Items.Count >= 1000 Then ListBox1.Items.Clear()
            ListBox1.Items.Add(Value)
            ' Selecting the newest line keeps the end of the log in view.
            ListBox1.SelectedIndex = ListBox1.Items.Count - 1
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Sub ReadTransponder"
    ''' <summary>
    ''' Runs the read button's handler in code and returns True once it returns; an exception from
    ''' the handler passes on to the caller. With cbConti checked, this does not return until the
    ''' loop stops.
    ''' </summary>
    Function ReadTransponder() As Boolean
        ReadTransponder = False

        IsKeyAction = True
        btReadTransponder_Click(Nothing, Nothing)
        IsKeyAction = False
        ReadTransponder = True

    End Function
#End Region

#Region "Menu Events"

    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click
        ' Unchecking first lets a running continuous read end at its next loop test, even if the
        ' close is then declined.
        If cbConti.Checked Then
            cbConti.Checked = False
            InfoAdd("Stop Continues Read")
        End If
        If MsgBox("Close Form ?", vbYesNo, Me.Text) = vbYes Then Me.Close()
    End Sub

    Private Sub frmHF_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A close from the title bar ends a running continuous read too.
        cbConti.Checked = False
    End Sub

    Private Sub OtherItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OtherItem.Click
        ListBox1.Items.Clear()
    End Sub

#End Region

#Region "RFID Button Events"

    Private Sub btReadTransponder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadTransponder.Click

        Try

            ' The read loop calls DoEvents, so a button left enabled could start a second handler
            ' on top of a running one.
            btReadTransponder.Enabled = False
            btReadWriteData.Enabled = False
            btGetVersion.Enabled = False

            fc.RFID.CheckReaderCTS()

            ' Do ... Loop Until tests at the bottom, so with cbConti unchecked the body runs
            ' exactly once.
            If cbConti.Checked Then InfoAdd("Start Continues Read")

            Do
                ' Lets clicks and checkbox changes be handled mid-loop; this is the only way
                ' cbConti can become False and stop the loop.
                Application.DoEvents()

                ' Reader info is only fetched while the label still says "No Reader". Once it has
                ' been found it is not asked for again, and a failed query leaves the label so the
                ' next pass retries.
                If lbReaderInfo.Text = "No Reader" Then
                    If fc.RFID.GetReaderInfo(0) Then
                        lbReaderInfo.Text = fc.RFID.InfoReader(2)
                    Else
                        lbReaderInfo.Text = "No Reader"
                    End If
                End If

                If fc.RFID.GetUID Then
                    InfoAdd(fc.RFID.UIDNr)
                    InfoAdd(fc.RFID.TagTyp)
                    fc.PlaySound()
                Else
                    InfoAdd("No UID found")
                    InfoAdd(fc.errortext)

                    If Not fc.RFID.LastCTS Then
                        InfoAdd("Reader = Power Down")
                    End If

                    ' For example, LastErrorID -1030 sets IsRefreshRFID, and the reader is
                    ' re-initialised before the next pass. Any other error clears the flag.
                    If fc.RFID.LastErrorID = -1039 Or fc.RFID.LastErrorID = -1030 Then
                        IsRefreshRFID = True
                        InfoAdd("Reader = Power Down")
                    Else
                        IsRefreshRFID = False
                    End If

                    If IsRefreshRFID Then
                        ' This goes straight to the list, so it skips InfoAdd's 1000-entry clear
                        ' and does not move the selection.
                        ListBox1.Items.Add("InitReaderHF")
                        fc.InitReaderHF()
                    End If

                End If

            Loop Until cbConti.Checked = False

        Finally

            ' Finally re-enables the buttons after a normal end, an exception, or an Exit Sub in
            ' the Try.
            btReadTransponder.Enabled = True
            btReadWriteData.Enabled = True
            btGetVersion.Enabled = True

        End Try

    End Sub

    Private Sub btGetVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGetVersion.Click

        Try

            btReadTransponder.Enabled = False
            btReadWriteData.Enabled = False
            btGetVersion.Enabled = False

            fc.RFID.CheckReaderCTS()

            If fc.RFID.GetReaderInfo(0) Then
                ' Index 2 of InfoReader is the same entry the read loop shows in lbReaderInfo.
                lbReaderInfo.Text = fc.RFID.InfoReader(2)
                InfoAdd(fc.RFID.InfoReader(0))
                InfoAdd(fc.RFID.InfoReader(1))
                InfoAdd(fc.RFID.InfoReader(2))
                InfoAdd(fc.RFID.InfoReader(3))
            End If

        Finally

            btReadTransponder.Enabled = True
            btReadWriteData.Enabled = True
            btGetVersion.Enabled = True

        End Try

    End Sub

    Private Sub btReadWriteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadWriteData.Click

        Try

            btReadTransponder.Enabled = False
            btReadWriteData.Enabled = False
            btGetVersion.Enabled = False

            fc.RFID.CheckReaderCTS()

            ' Index 0 is read and index 1 is write; any other index does nothing but refresh the
            ' buttons.
            If cbReadWriteBox.SelectedIndex = 0 Then
                InfoAdd("Search UID")
                If fc.RFID.GetUID Then

                    InfoAdd(fc.RFID.UIDNr)
                    InfoAdd(fc.RFID.TagTyp)
                    fc.PlaySound()

                    txtData.Text = ""

                    ' SRI & SLI
                    If fc.HF_Reader_Typ = HFReaderTyp.BT_HF Then
                        If fc.RFID.ReadTagBlock(NumBlock.Value, 2, 0) Then
                            InfoAdd(fc.RFID.BlockDataAScII)
                            txtData.Text = fc.RFID.BlockDataAScII
                            InfoAdd("Read = OK")
                        Else
                            InfoAdd(fc.errortext)
                            InfoAdd("No Data found")
                        End If
                    End If

                    ' Mifare
                    If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then
                        ' The order is select, set the key for the block in NumBlock, then read.
                        fc.RFID.SelectMifare()

                        InfoAdd("SetKey Mifare")
                        fc.RFID.SetKeyMifare(NumBlock.Value)
                        InfoAdd("Read Mifare")
                        If fc.RFID.ReadMifare(NumBlock.Value, 1, 0) Then
                            InfoAdd(fc.RFID.BlockDataAScII)
                            txtData.Text = fc.RFID.BlockDataAScII
                            InfoAdd("Read = OK")
                        Else
                            InfoAdd(fc.errortext)
                            InfoAdd("No Data found")
                        End If
                    End If
                Else
                    InfoAdd("No UID found")
                End If
            End If

            If cbReadWriteBox.SelectedIndex = 1 Then

                ' Only the length is checked here, not the characters. It matches the MaxLength
                ' that TagView_SelectedIndexChanged sets: 8 for BT_HF and 16 for BT_HF_MF. The
                ' Exit Sub still runs Finally, so the buttons come back on.
                If fc.HF_Reader_Typ = HFReaderTyp.BT_HF And txtData.Text.Length <> 8 Then
                    InfoAdd("Error. Text need 8 digits Hex")
                    txtData.Focus()
                    Exit Sub
                End If

                If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF And txtData.Text.Length <> 16 Then
                    InfoAdd("Error. Text need 16 digits Hex")
                    txtData.Focus()
                    Exit Sub
                End If

                InfoAdd("Search UID")
                If fc.RFID.GetUID Then
                    InfoAdd(fc.RFID.UIDNr)
                    fc.PlaySound()

                    ' SRI & SLI
                    If fc.HF_Reader_Typ = HFReaderTyp.BT_HF Then
                        If fc.RFID.WriteTagBlock(NumBlock.Value, 2, txtData.Text, 0) Then
                            InfoAdd("Write = OK")
                        Else
                            InfoAdd(fc.errortext)
                            InfoAdd("Write = ERROR")
                        End If
                    End If

                    ' Mifare
                    If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then
                        fc.RFID.SelectMifare()

                        InfoAdd("SetKey Mifare")
                        fc.RFID.SetKeyMifare(NumBlock.Value)
                        InfoAdd("Read Mifare")
                        If fc.RFID.WriteMifare(NumBlock.Value, 1, txtData.Text, 0) Then
                            InfoAdd("Write = OK")
                        Else
                            InfoAdd(fc.errortext)
                            InfoAdd("Write = ERROR")
                        End If

                    End If

                Else
                    InfoAdd("No UID found")
                End If
            End If

        Finally

            btReadTransponder.Enabled = True
            btReadWriteData.Enabled = True
            btGetVersion.Enabled = True

        End Try

    End Sub

#End Region

#Region "FormEvents"

    Private Sub frmHF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Mode 0 (read) is the start mode. cbReadWriteBox_SelectedIndexChanged copies its text
        ' onto the action button.
        cbReadWriteBox.SelectedIndex = 0

        SpecialItem.Enabled = False
        MifareItem.Enabled = False


        TagView.SelectedIndex = 0
        ' Calling the handler directly makes the reader type, menus and MaxLength take effect even
        ' if setting the index raised no event.
        TagView_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    Private Sub cbReadWriteBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbReadWriteBox.SelectedIndexChanged

        btReadWriteData.Text = cbReadWriteBox.Text

    End Sub

    Private Sub ClearItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearItem.Click

        ListBox1.Items.Clear()

    End Sub

    Private Sub cbConti_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TagView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagView.SelectedIndexChanged

        ' The index is stored as the reader type, so TagView's item order must line up with the
        ' HFReaderTyp values.
        fc.HF_Reader_Typ = TagView.SelectedIndex

        SpecialItem.Enabled = fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF
        MifareItem.Enabled = fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF

        ' For any other reader type, MaxLength keeps its last value.
        If fc.HF_Reader_Typ = HFReaderTyp.BT_HF Then txtData.MaxLength = 8
        If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then txtData.MaxLength = 16

    End Sub

    Private Sub MifareItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MifareItem.Click
        ' Opens the key dialog modally, filled in with the current MifareKey and the selected
        ' TagView entry, then disposes it once it closes.
        Dim myFrm As New frmMifareKey
        myFrm.txtKey.Text = fc.RFID.MifareKey
        myFrm.lbTagInfo.Text = TagView.Items(TagView.SelectedIndex)
        myFrm.ShowDialog()
        If myFrm IsNot Nothing Then myFrm.Dispose() : myFrm = Nothing
    End Sub

#End Region

End Class
