''' <summary>
''' Drives a reader of low-frequency transponders from one form: it lists the tag types the reader's
''' version string supports, reads the selected type once or in a loop, and reads or writes numbered
''' data blocks. Every list item starts with "Typ n", and the single digit n is parsed back out as
''' the tag type that GetTagTypeFromItem, SetActiveButton and the read handler pass on. Selection,
''' read and block results go through fc's TagType, TagName and RFIDData fields, and the hardware
''' calls go through fc.MyBTLF. SetItemsToListView must fill the list and an item must be selected
''' before the read and block handlers run, because they index TagView.SelectedIndex. A block
''' operation first runs a read and only goes on if a tag was selected.
''' </summary>
Public Class frmLF

	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

	End Sub

    ''' <summary>
    ''' Set to True only while ReadTransponder runs the read handler, so it marks a read started
    ''' from code rather than by the button.
    ''' </summary>
    Public IsKeyAction As Boolean = False
    Public IsFirst As Boolean
    Private MySelectTagTyp As Integer

    ''' <summary>
    ''' Rebuilds the tag list from the version string. Each item keeps "Typ " plus one digit at the
    ''' front, because GetTagTypeIndex and GetTagTypeFromItem read the character at position 4.
    ''' </summary>
    Public Sub SetItemsToListView(ByVal Version As String)
        TagView.Items.Clear()
        ' Each branch matches when its marker occurs after the first character of the version
        ' string. A version that matches none of the markers gets all eight types.
        If (Version.IndexOf("btrw-hdx") > 0) Then
            TagView.Items.Add("Typ 0 - EM 41xx (UNIQUE) - RO")
            TagView.Items.Add("Typ 2 - FDX-B ISO 11784/5 - RO")
            TagView.Items.Add("Typ 4 - HDX Transponder (TI) - RW")
        ElseIf (Version.IndexOf("btrw-rw") > 0) Then
            TagView.Items.Add("Typ 1 - HITAG S/HITAG 1 - RW")
            TagView.Items.Add("Typ 3 - Q5/AT5557/ATA5567 - RW")
            TagView.Items.Add("Typ 5 - HITAG 2 - RW")
            TagView.Items.Add("Typ 6 - EM4305 - RW")
        ElseIf (Version.IndexOf("btrw-ti") > 0) Then
            TagView.Items.Add("Typ 0 - EM 41xx (UNIQUE) - RO")
            TagView.Items.Add("Typ 2 - FDX-B ISO 11784/5 - RO")
            TagView.Items.Add("Typ 7 - EM4450/4550 (TITAN) - RW")
        Else
            TagView.Items.Add("Typ 0 - EM 41xx (UNIQUE) - RO")
            TagView.Items.Add("Typ 1 - HITAG S/HITAG 1 - RW")
            TagView.Items.Add("Typ 2 - FDX-B ISO 11784/5 - RO")
            TagView.Items.Add("Typ 3 - Q5/AT5557/ATA5567 - RW")
            TagView.Items.Add("Typ 4 - HDX Transponder (TI) - RW")
            TagView.Items.Add("Typ 5 - HITAG 2 - RW")
            TagView.Items.Add("Typ 6 - EM4305 - RW")
            TagView.Items.Add("Typ 7 - EM4450/4550 (TITAN) - RW")
        End If
    End Sub

    ''' <summary>
    ''' Types 0 and 2, the read-only entries, turn off the block read/write controls. All other
    ''' types turn them on.
    ''' </summary>
    Public Sub SetActiveButton()
        If GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex))) = 0 _
        Or GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex))) = 2 Then
            cbReadWriteBox.Enabled = False
            NumBlock.Enabled = False
            btReadWriteData.Enabled = False
            txtData.Enabled = False
        Else
            cbReadWriteBox.Enabled = True
            NumBlock.Enabled = True
            btReadWriteData.Enabled = True
            txtData.Enabled = True
        End If
        ' The type equal to TagTyp.TIRIS_TAG allows 16 characters of block data. Every other type
        ' allows 8.
        If GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex))) = TagTyp.TIRIS_TAG Then
            txtData.MaxLength = 16
        Else
            txtData.MaxLength = 8
        End If

        ' SpecialItem is on for types 7 and 5. Type 7 also enables the TITAN password item, and
        ' type 5 the HITAG 2 password item.
        If GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex))) = 7 Then
            SpecialItem.Enabled = True
            TitanPassItem.Enabled = True
            Hitag2Item.Enabled = False
        ElseIf GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex))) = 5 Then
            SpecialItem.Enabled = True
            TitanPassItem.Enabled = False
            Hitag2Item.Enabled = True
        Else
            SpecialItem.Enabled = False
            TitanPassItem.Enabled = False
            Hitag2Item.Enabled = False
        End If
    End Sub

    Private Sub btGetVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGetVersion.Click
        Dim RFIDVersion As String = ""
        RFIDVersion = fc.MyBTLF.GetVersion()
        InfoAdd(RFIDVersion)
    End Sub

    ''' <summary>
    ''' Maps a type number to its position in the current list. For example, with the "btrw-rw"
    ''' list, value 5 matches "Typ 5 - HITAG 2 - RW" and gives index 2. When nothing matches, Return
    ''' Nothing in an Integer function gives 0.
    ''' </summary>
    Public Function GetTagTypeIndex(ByVal value As Integer) As Integer
        Dim cnt As Integer
        Dim myRead As String
        For cnt = 0 To TagView.Items.Count - 1
            myRead = CStr(TagView.Items(cnt))
            myRead = myRead.Substring(4, 1)
            If value = CInt(myRead) Then
                Return cnt
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' "Typ 6 - EM4305 - RW".Substring(4, 1) is "6", so CInt gives 6. Only one digit is read.
    ''' </summary>
    Private Function GetTagTypeFromItem(ByVal value As String) As Integer
        Return CInt(value.Substring(4, 1))
    End Function

    ''' <summary>
    ''' TagName holds the whole item text, which the password dialogs show as their tag label.
    ''' </summary>
    Private Sub TagView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TagView.SelectedIndexChanged
        fc.TagType = GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex)))
        fc.TagName = CStr(TagView.Items(TagView.SelectedIndex))
        btReadTransponder.Text = "Read Transponder (" & fc.TagType.ToString & ")"

        ' Updates the block controls, data length and menu items for the newly chosen type.
        SetActiveButton()


    End Sub

    ''' <summary>
    ''' Runs the read handler from code, for example before a block operation, so a tag is selected
    ''' first.
    ''' </summary>
    Public Sub ReadTransponder()
        IsKeyAction = True
        btReadTransponder_Click(Nothing, Nothing)
        IsKeyAction = False

    End Sub

    Private Sub btReadTransponder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadTransponder.Click
        ' The type is parsed again here, so a read always uses the current selection.
        fc.TagType = GetTagTypeFromItem(CStr(TagView.Items(TagView.SelectedIndex)))
        Try
            ' The buttons stay disabled while reading so that clicks handled during DoEvents
            ' cannot start a second read or a block operation. The Finally block always enables
            ' them again, the block button only for a writable tag type.
            btReadTransponder.Enabled = False
            btReadWriteData.Enabled = False
            btGetVersion.Enabled = False

            If cbConti.Checked Then
                InfoAdd("Start Continues Read")
            End If

            ' The body runs at least once. With cbConti unchecked, that is a single read. DoEvents
            ' lets the user uncheck cbConti or close the form, which ends the loop at its next
            ' test.
            Do
                Application.DoEvents()

                If fc.TagType = 7 And fc.MyBTLF.TitanPassword = "" Then
                    ' For type 7 the TITAN password falls back to "00000000" only when none is set,
                    ' so a password entered through the TITAN menu is kept.
                    fc.MyBTLF.TitanPassword = "00000000"
                End If
                ' The returned string is sorted below into error codes, or is taken as the tag
                ' number.
                fc.RFIDData = fc.MyBTLF.SelectTag(fc.TagType)

                ' A reply containing "- 1" through "- 6" is reported as no transponder. "Error:
                ' 54" and "- 99" have their own messages, and any other reply is logged as a tag
                ' number with a sound.
                If fc.RFIDData Like "*- 1*" Or fc.RFIDData Like "*- 2*" Or fc.RFIDData Like "*- 3*" Or fc.RFIDData Like "*- 4*" _
                    Or fc.RFIDData Like "*- 5*" Or fc.RFIDData Like "*- 6*" Then
                    InfoAdd("[" & fc.RFIDData & " ]" & " No Transponder selected")
                ElseIf fc.RFIDData = "Error: 54" Then
                    InfoAdd("[54] Not available in this firmware")
                ElseIf fc.RFIDData = "- 99" Then
                    InfoAdd("[- 99]" & " Reader-Error")
                    InfoAdd("Reader = Power Down")
                Else
                    InfoAdd("TAG-Nr. :" & fc.RFIDData)
                    fc.PlaySound()

                End If

            Loop Until cbConti.Checked = False

        Finally
            btReadTransponder.Enabled = True
            ' The block button follows the selected tag type, so it stays off for read-only types.
            SetActiveButton()
            btGetVersion.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to the log and selects it, so the list scrolls to the newest entry. An
    ''' empty value is ignored, and any exception is caught and dropped, so a logging failure never
    ''' stops the caller.
    ''' </summary>
    Public Sub InfoAdd(ByVal Value As String)
        Try
            If Value = "" Or Len(Value) = 0 Then : Exit Sub : End If
            ' The log is cleared at 1000 entries to keep it bounded, before the new entry is
            ' added, so that entry stays shown.
            If ListBox1.Items.Count >= 1000 Then
                ListBox1.Items.Clear()
            End If
            ListBox1.Items.Add(Value)
            ListBox1.SelectedIndex = ListBox1.Items.Count - 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ReadTransponder is called first so the tag is selected. The block step runs only if
    ''' fc.MyBTLF.IsTagSelect reports success. Index 0 of cbReadWriteBox reads the block in
    ''' NumBlock, and index 1 writes txtData to it.
    ''' </summary>
    Private Sub btReadWriteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadWriteData.Click
        ReadTransponder()
        If fc.MyBTLF.IsTagSelect = False Then : Exit Sub : End If
        Try
            cbReadWriteBox.Enabled = False


            If cbReadWriteBox.SelectedIndex = 0 Then    'ReadData
                txtData.Text = ""
                fc.RFIDData = fc.MyBTLF.ReadTagData(fc.TagType, NumBlock.Value.ToString)
                If fc.RFIDData = "- 1" Then : InfoAdd("Read Error") : End If
                If fc.RFIDData = "- 2" Then : InfoAdd("Read Error") : End If

                ' Replies of eight or more characters are taken as block data. Shorter replies
                ' such as "- 1" are only reported as errors above.
                If fc.RFIDData.Length >= 8 Then
                    InfoAdd("Tag-Data: " & fc.RFIDData)
                    txtData.Text = fc.RFIDData
                End If
            End If
            If cbReadWriteBox.SelectedIndex = 1 Then    'WriteData
                fc.RFIDData = fc.MyBTLF.WriteTagData(fc.TagType, NumBlock.Value.ToString, txtData.Text)
                If fc.RFIDData = "- 1" Then : InfoAdd("Write Error") : End If
                If fc.RFIDData = "- 2" Then : InfoAdd("Write Error") : End If
                If fc.RFIDData = "- 3" Then : InfoAdd("Block length Error") : End If
                ' Any write reply containing "+" counts as success.
                If fc.RFIDData Like "*+*" Then : InfoAdd("Write OK") : End If
            End If

        Finally
            ' The operation box is re-enabled even when a read or write throws.
            cbReadWriteBox.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' A continuous read is stopped before the confirmation box, so the loop has ended whether or
    ''' not the user goes on to close the form.
    ''' </summary>
    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click
        If cbConti.Checked Then
            cbConti.Checked = False
            InfoAdd("Stop Continues Read")
        End If
        If MsgBox("Close Form ?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub frmLF_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A close from the title bar ends a running continuous read too.
        cbConti.Checked = False
    End Sub

    Private Sub cbReadWriteBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbReadWriteBox.SelectedIndexChanged
        ' The action button's caption follows the chosen operation.
        btReadWriteData.Text = cbReadWriteBox.Text
    End Sub

    Private Sub frmLF_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

    End Sub

    ''' <summary>
    ''' Read is the default operation. Loading CheckBox1 from CTSInfo fires
    ''' CheckBox1_CheckStateChanged when the state changes, which writes the same value to RTS.
    ''' </summary>
    Private Sub frmLF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbReadWriteBox.SelectedIndex = 0
        CheckBox1.Checked = fc.MyBTLF.CTSInfo
    End Sub

    ''' <summary>
    ''' The dialog opens pre-filled with the current TITAN password. After it closes, txtPassword1
    ''' is stored whatever the dialog result was. A blank password is replaced by "00000000" at the
    ''' next type 7 read.
    ''' </summary>
    Private Sub TitanPassItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitanPassItem.Click
        Dim myFrm As New frmPassword

        myFrm.txtPassword1.Text = fc.MyBTLF.TitanPassword
        myFrm.txtPassword2.Text = fc.MyBTLF.TitanPassword
        myFrm.lbTagInfo.Text = fc.TagName
        myFrm.ShowDialog()
        fc.MyBTLF.TitanPassword = myFrm.txtPassword1.Text
        myFrm.Dispose()
        myFrm = Nothing
    End Sub

    ''' <summary>
    ''' Works like the TITAN item, but stores the HITAG 2 password.
    ''' </summary>
    Private Sub Hitag2Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Hitag2Item.Click
        Dim myFrm As New frmPassword

        myFrm.txtPassword1.Text = fc.MyBTLF.Hitag2Password
        myFrm.txtPassword2.Text = fc.MyBTLF.Hitag2Password
        myFrm.lbTagInfo.Text = fc.TagName
        myFrm.ShowDialog()
        fc.MyBTLF.Hitag2Password = myFrm.txtPassword1.Text
        myFrm.Dispose()
        myFrm = Nothing
    End Sub

    ''' <summary>
    ''' The RTS setting of the reader always follows this box.
    ''' </summary>
    Private Sub CheckBox1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        If CheckBox1.Checked Then
            fc.MyBTLF.RTS = True
        Else
            fc.MyBTLF.RTS = False
        End If
    End Sub

    Private Sub CheckBox2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckStateChanged
        ' The reader's PowerCheck setting follows this box's state.
        fc.MyBTLF.PowerCheck = CheckBox2.Checked
    End Sub

    Private Sub ClearItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearItem.Click
        ' Empties the log at once, separate from the automatic clear at 1000 entries.
        ListBox1.Items.Clear()
    End Sub

    Private Sub EventItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EventItem.Click
        ' Only toggles the item's check mark. No other code here reads it.
        EventItem.Checked = Not EventItem.Checked
    End Sub

    Private Sub cbConti_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbConti.CheckStateChanged


    End Sub
End Class
