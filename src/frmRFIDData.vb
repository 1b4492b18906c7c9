' Reads an RFID tag's identifier and user data through an LF, HF or UHF reader, looks the
' identifier up in the local tblDaten table, and lets the user edit the fields and save them to
' both the tag and the table. A read goes through btReadTag_Click: the tag identifier goes into
' txtBox1, ReadTagDataLF or ReadTagDataHF puts the tag's user text into txtBox2, and
' GetDataFromDatabase fills the remaining boxes and sets DBStatus. A write goes through
' btWrite_Click: the text is written to the tag, then WriteDataToDataBase inserts or updates the
' row keyed by txtBox1 according to DBStatus, so a read has to come before a write. Every database
' method works on the conn_bar, cmd_bar, rs_bar and ds_bar members reached through fc, and each
' closes and reopens the connection first. ButtonActive and TextBoxActive keep the controls in
' step with this read-then-write sequence.
Imports BT_LF.FeigReader
Imports BT_LF.Helper
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlServerCe

Public Class frmRFIDData

    Const UpdateSql As String = "UPDATE [tblDaten] SET [VarField1] = @p1, [VarField2] = @p2, [VarField3] = @p3, [VarField4] = @p4, [VarField5] = @p5 "
    Const InsertSql As String = "INSERT INTO [tblDaten] ([VarField1], [VarField2], [VarField3], [VarField4], [VarField5]) VALUES (@p1, @p2, @p3, @p4, @p5)"

    ''' <summary>
    ''' Holds "AddNew" when the last read tag had no row and "Edit" when it had one. Before the
    ''' first read it is empty, and WriteDataToDataBase then treats the save as an edit.
    ''' </summary>
    Dim DBStatus As String
    Dim thisDate As Date
    ''' <summary>
    ''' Shown in lbInfo1 on every read, and also used to build the "No ... found" message.
    ''' </summary>
    Public TagInfo As String
    Public frmDataDlg As frmData

    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click

        ' The form closes only on Yes, and closing runs frmRFIDData_Closing, which releases the
        ' connection.
        If MsgBox("Close Form ?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows every row of tblDaten in a modal grid dialog. When the count is zero, only the count
    ''' label is set and the grid stays empty. If the connection cannot be opened, no dialog
    ''' appears.
    ''' </summary>
    Private Sub DataItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataItem.Click
        Dim frmDataDlg As New frmData

        fc.CloseConnection()
        fc.OpenConnection()
        If fc.conn_bar IsNot Nothing AndAlso fc.conn_bar.State = ConnectionState.Open Then
            fc.SC(1)
            'Data Grid leeren
            frmDataDlg.DataGrid1.DataSource = Nothing

            'Anzahl Datensätze ermitteln
            Dim iRecordCount As Integer = fc.GetRecordCount()
            frmDataDlg.CountLabel1.Text = iRecordCount.ToString
            frmDataDlg.LabelI1.Text = "Data:"

            If iRecordCount > 0 Then
                fc.cmd_bar.CommandText = "Select * from tblDaten"
                fc.rs_bar.SelectCommand = fc.cmd_bar
                ' The dataset is shared with the lookup and save methods, so it is cleared first
                ' to keep their leftover rows out of the grid.
                fc.ds_bar.Clear()

                fc.rs_bar.Fill(fc.ds_bar, "tblDaten")
                'Bit einstellen, dass column Header sichtbar werden
                frmDataDlg.DataGrid1.ColumnHeadersVisible = True
                frmDataDlg.DataGrid1.DataSource = fc.ds_bar.Tables("tblDaten")
            Else

            End If
            fc.SC(0)
            ' Blocks until the dialog closes, after which the dialog is disposed.
            frmDataDlg.ShowDialog()

            If (Not frmDataDlg Is Nothing) Then
                frmDataDlg.Dispose()
                frmDataDlg = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when a row with VarField1 equal to TagNr exists, and copies VarField3 to
    ''' VarField5 into txtBox3 to txtBox5. The connection is closed only when a row is found;
    ''' otherwise it is left open.
    ''' </summary>
    Private Function FindTAGInTable(ByVal TagNr As String) As Boolean
        Dim ret As Boolean
        Dim anzahl As Integer

        ret = False


        fc.CloseConnection()
        fc.OpenConnection()
        If fc.conn_bar IsNot Nothing AndAlso fc.conn_bar.State = ConnectionState.Open Then

            ' Doubles any apostrophe so that it stays inside the SQL literal; for example, A'B
            ' becomes 'A''B'.
            Dim sTagNr As String = Replace(TagNr, "'", "''")

            'SELECT Datenfelder
            Dim sSql As String = "SELECT * FROM tblDaten WHERE VarField1 = '" & sTagNr & "'"

            fc.cmd_bar.CommandText = sSql
            fc.rs_bar.SelectCommand = fc.cmd_bar

            'DataSource leeren
            fc.ds_bar.Clear()

            'Daten in Dataset lesen
            anzahl = fc.rs_bar.Fill(fc.ds_bar, "tblDaten")

            ' Fill returns the number of rows it added, so zero means the tag is not stored yet.
            If anzahl > 0 Then
                Dim myrow As DataRow
                ' Only the first row that the filter finds is used.
                myrow = fc.ds_bar.Tables("tblDaten").Select("VarField1='" & sTagNr & "'")(0)

                ret = True

                ' For Manchester and Temic tags, txtBox2 keeps the text that ReadTagDataLF read
                ' from the tag. For every other tag type, the stored VarField2 replaces it.
                If fc.TagType = TagTyp.Manchester_Tag Or fc.TagType = TagTyp.Temic_Tag Then
                Else
                    txtBox2.Text = myrow("VarField2").ToString
                End If
                txtBox3.Text = myrow("VarField3").ToString
                txtBox4.Text = myrow("VarField4").ToString
                txtBox5.Text = myrow("VarField5").ToString

                myrow = Nothing
                fc.CloseConnection()
            End If
        End If
        FindTAGInTable = ret
    End Function


    ''' <summary>
    ''' A BT_HF reader reads through ReadTagBlock, while a BT_HF_MF reader first selects the Mifare
    ''' card and key 2 and then calls ReadMifare. For any other reader type, or a failed read,
    ''' txtBox2 is set to an empty string.
    ''' </summary>
    Private Function ReadTagDataHF() As Boolean
        Dim ret As Boolean = False
        Dim tempStr As String = ""

        If fc.HF_Reader_Typ = HFReaderTyp.BT_HF Then
            If fc.RFID.ReadTagBlock(10, 2, 0) Then
                tempStr = fc.RFID.BlockDataAScII
            End If
        End If

        If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then
            fc.RFID.SelectMifare()
            fc.RFID.SetKeyMifare(2)
            If fc.RFID.ReadMifare(2, 1, 0) Then
                tempStr = fc.RFID.BlockDataAScII
            End If
        End If

        txtBox2.Text = tempStr

        Return ret

    End Function

    ''' <summary>
    ''' For each of the three tag types, reads blocks 10 and 11, which WriteTagDataLF fills with 8
    ''' hex digits each. Both must have at least 8 characters before they are joined, so 16 hex
    ''' digits become the 8-character text. If either block is short, an empty string is converted
    ''' instead. Any other tag type leaves txtBox2 unchanged.
    ''' </summary>
    Private Function ReadTagDataLF() As Boolean
        Dim ret As Boolean = False
        Dim sLowData As String = ""
        Dim sHighData As String = ""

        Dim tempStr As String = ""

        Select Case fc.TagType
            Case TagTyp.TIRIS_TAG

                sLowData = fc.MyBTLF.ReadTagData(fc.TagType, 10)
                sHighData = fc.MyBTLF.ReadTagData(fc.TagType, 11)
                ' A short block in either half makes the whole read fail, so a partly written tag
                ' never shows half its text.
                If sLowData.Length >= 8 And sHighData.Length >= 8 Then
                    tempStr = sLowData & sHighData
                    ret = True
                End If

                tempStr = fc.MyBTLF.HexToASCII(tempStr)
                txtBox2.Text = tempStr

            Case TagTyp.Temic_Tag

                sLowData = fc.MyBTLF.ReadTagData(fc.TagType, 10)
                sHighData = fc.MyBTLF.ReadTagData(fc.TagType, 11)
                If sLowData.Length >= 8 And sHighData.Length >= 8 Then
                    tempStr = sLowData & sHighData
                    ret = True
                End If

                tempStr = fc.MyBTLF.HexToASCII(tempStr)
                txtBox2.Text = tempStr

            Case TagTyp.Manchester_Tag

                sLowData = fc.MyBTLF.ReadTagData(fc.TagType, 10)
                sHighData = fc.MyBTLF.ReadTagData(fc.TagType, 11)
                If sLowData.Length >= 8 And sHighData.Length >= 8 Then
                    tempStr = sLowData & sHighData
                    ret = True
                End If

                tempStr = fc.MyBTLF.HexToASCII(tempStr)
                txtBox2.Text = tempStr

            End Select

        Return ret

    End Function

    ''' <summary>
    ''' Pads txtBox2 with spaces to the block size: 16 characters for a Mifare reader and 8
    ''' otherwise. For example, "ABC" gets 13 spaces on Mifare. Longer text is not cut, so the
    ''' length check fails, nothing is written, and False is returned.
    ''' </summary>
    Private Function WriteTagDataHF() As Boolean
        Dim ret As Boolean = False
        Dim tempStr As String = txtBox2.Text
        Dim i As Integer = tempStr.Length

        If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then
            ' Runs while the length is at most 15, so it stops at exactly 16 characters.
            While i <= 15
                tempStr = tempStr & Chr(32)
                i = i + 1
            End While
            If tempStr.Length = 16 Then
                fc.RFID.SelectMifare()
                fc.RFID.SetKeyMifare(2)

                ret = fc.RFID.WriteMifare(2, 1, tempStr, 0)
            End If
        Else
            While i <= 7
                tempStr = tempStr & Chr(32)
                i = i + 1
            End While
            If tempStr.Length = 8 Then
                ret = fc.RFID.WriteTagBlock(10, 2, tempStr, 0)
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Pads txtBox2 to 8 characters, converts it to hex and expects 16 digits, then writes the
    ''' first 8 digits to block 10 and the last 8 to block 11. These are the same blocks
    ''' ReadTagDataLF reads back. For example, "HELLO" becomes "HELLO" plus three spaces before
    ''' conversion. Text longer than 8 characters skips both writes.
    ''' </summary>
    Private Function WriteTagDataLF() As Boolean
        Dim ret As Boolean = False
        Dim slowData As String = ""
        Dim sHighData As String = ""

        Dim i As Integer
        Dim tempStr As String
        Select Case fc.TagType
            Case TagTyp.TIRIS_TAG

                tempStr = txtBox2.Text
                i = tempStr.Length
                While i <= 7
                    tempStr = tempStr & Chr(32)
                    i = i + 1
                End While

                tempStr = fc.MyBTLF.ASCIIToHex(tempStr)

                If tempStr.Length = 16 Then
                    slowData = fc.MyBTLF.WriteTagData(fc.TagType, 10, tempStr.Substring(0, 8))
                    sHighData = fc.MyBTLF.WriteTagData(fc.TagType, 11, tempStr.Substring(8, 8))
                End If

            Case TagTyp.Temic_Tag

                tempStr = txtBox2.Text
                i = tempStr.Length
                While i <= 7
                    tempStr = tempStr & Chr(32)
                    i = i + 1
                End While

                tempStr = fc.MyBTLF.ASCIIToHex(tempStr)

                If tempStr.Length = 16 Then
                    slowData = fc.MyBTLF.WriteTagData(fc.TagType, 10, tempStr.Substring(0, 8))
                    sHighData = fc.MyBTLF.WriteTagData(fc.TagType, 11, tempStr.Substring(8, 8))
                End If

            Case TagTyp.Manchester_Tag

                tempStr = txtBox2.Text
                i = tempStr.Length
                While i <= 7
                    tempStr = tempStr & Chr(32)
                    i = i + 1
                End While

                tempStr = fc.MyBTLF.ASCIIToHex(tempStr)

                If tempStr.Length = 16 Then
                    slowData = fc.MyBTLF.WriteTagData(fc.TagType, 10, tempStr.Substring(0, 8))
                    sHighData = fc.MyBTLF.WriteTagData(fc.TagType, 11, tempStr.Substring(8, 8))
                End If

        End Select
        ' Succeeds only when both block writes returned "+". When no write took place both strings
        ' are still empty, so the result is False.
        ret = (slowData = "+") And (sHighData = "+")
        Return ret
    End Function

    ''' <summary>
    ''' Saves the five text boxes as the row for TagNr, as an insert when DBStatus is "AddNew" and
    ''' otherwise as an update of the existing row. Returns False without saving when the connection
    ''' cannot be opened, or when editing and no row matches.
    ''' </summary>
    Private Function WriteDataToDataBase(ByVal TagNr As String) As Boolean
        Dim ret As Boolean = False
        Dim NewDataSet As Boolean

        'if write to database ?
        If DBStatus = "AddNew" Then
            NewDataSet = True
        End If

        Dim thisTime As Date
        thisTime = Now()

        fc.CloseConnection()
        fc.OpenConnection()
        If fc.conn_bar Is Nothing OrElse fc.conn_bar.State <> ConnectionState.Open Then
            fc.CloseConnection()
            Exit Function
        End If

        Dim sTagNr As String = Replace(TagNr, "'", "''")

        fc.cmd_bar.CommandText = "SELECT * FROM tblDaten WHERE VarField1 = '" & sTagNr & "'"
        fc.rs_bar.SelectCommand = fc.cmd_bar
        ' The builder derives its commands from the select command just set, so the select has to
        ' be assigned first.
        Dim cb As New SqlCeCommandBuilder(fc.rs_bar)
        fc.rs_bar.InsertCommand = cb.GetInsertCommand()

        fc.rs_bar.UpdateCommand = cb.GetInsertCommand()
        fc.rs_bar.UpdateCommand.CommandText = UpdateSql & " WHERE ([VarField1] = '" & sTagNr & "')"

        fc.ds_bar.Clear()
        Dim anzahl As Integer = fc.rs_bar.Fill(fc.ds_bar, "tblDaten")

        ' An edit whose row has disappeared saves nothing. The connection is closed before
        ' leaving.
        If anzahl = 0 And NewDataSet = False Then
            fc.CloseConnection()
            Exit Function
        End If

        Dim myrow As DataRow
        ' A new row is always created; when editing, it is replaced by the first row matching the
        ' tag number.
        myrow = fc.ds_bar.Tables("tblDaten").NewRow
        If NewDataSet = False Then
            myrow = fc.ds_bar.Tables("tblDaten").Select("VarField1='" & sTagNr & "'")(0)
        End If

        ' VarField5 always receives the save time. This overwrites the date that
        ' GetDataFromDatabase put there for a new tag.
        txtBox5.Text = thisTime.ToShortTimeString

        myrow("VarField1") = TagNr
        myrow("VarField2") = txtBox2.Text
        myrow("VarField3") = txtBox3.Text
        myrow("VarField4") = txtBox4.Text
        myrow("VarField5") = txtBox5.Text

        ' Only a new row needs adding. An edited row is already in the table, and the assignments
        ' above mark it as modified, so Update sends an update for it and an insert for an added
        ' row.
        If NewDataSet = True Then
            fc.ds_bar.Tables("tblDaten").Rows.Add(myrow)
        End If

        fc.rs_bar.Update(fc.ds_bar, "tblDaten")
        myrow = Nothing
        cb.Dispose()
        cb = Nothing
        ret = True

        Return ret

    End Function

    ''' <summary>
    ''' Sets DBStatus, which decides whether the next save inserts or updates. For a new tag it also
    ''' puts today's short date into txtBox5.
    ''' </summary>
    Private Sub GetDataFromDatabase(ByVal TagNr As String)
        If FindTAGInTable(TagNr) = False Then
            DBStatus = "AddNew"
            'Read Date today
            thisDate = Today
            txtBox5.Text = thisDate.ToShortDateString
        Else
            DBStatus = "Edit"
        End If

    End Sub
    ''' <summary>
    ''' Order matters here: the tag identifier fills txtBox1, the tag's user data fills txtBox2, and
    ''' the database lookup runs last so that it can overwrite txtBox2 to txtBox5. HF and UHF
    ''' readers follow the same path.
    ''' </summary>
    Private Sub btReadTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadTag.Click
        Try
            fc.SC(1)

            lbInfo1.Text = TagInfo
            lbInfo1.Refresh()

            Dim t As String
            If fc.Reader_Typ = TagReaderTyp.LF_Reader Then
                t = fc.MyBTLF.SelectTag(fc.TagType)
                If fc.MyBTLF.IsTagSelect Then
                    fc.PlaySound()
                    TextBoxActive(True)
                    txtBox1.Text = t
                    ButtonActive(2)
                    ReadTagDataLF()
                    GetDataFromDatabase(t)
                    txtBox2.Focus()
                Else
                    TextBoxActive(False)
                    txtBox1.Text = "No Tag found"
                    ButtonActive(1)
                    ' Turns the label into "No <TagInfo> found".
                    lbInfo1.Text = "No " & lbInfo1.Text & " found"
                    lbInfo1.Refresh()
                End If
            End If

            If fc.Reader_Typ = TagReaderTyp.HF_Reader Then
                fc.RFID.CheckReaderCTS()
                If (fc.RFID.GetUID) Then
                    fc.PlaySound()
                    t = fc.RFID.UIDNr
                    TextBoxActive(True)
                    txtBox1.Text = t
                    ButtonActive(2)
                    ReadTagDataHF()
                    GetDataFromDatabase(t)
                    txtBox2.Focus()
                Else
                    TextBoxActive(False)
                    txtBox1.Text = "No Tag found"
                    ButtonActive(1)
                    lbInfo1.Text = "No " & lbInfo1.Text & " found"
                    lbInfo1.Refresh()
                End If
            End If

            If fc.Reader_Typ = TagReaderTyp.UHF_Reader Then
                fc.RFID.CheckReaderCTS()
                If (fc.RFID.GetUID) Then
                    fc.PlaySound()
                    t = fc.RFID.UIDNr
                    TextBoxActive(True)
                    txtBox1.Text = t
                    ButtonActive(2)
                    ReadTagDataHF()
                    GetDataFromDatabase(t)
                    txtBox2.Focus()
                Else
                    TextBoxActive(False)
                    txtBox1.Text = "No Tag found"
                    ButtonActive(1)
                    lbInfo1.Text = "No " & lbInfo1.Text & " found"
                    lbInfo1.Refresh()
                End If
            End If

        Finally
            ' In the Finally block, so it runs even when a reader or database call throws,
            ' matching fc.SC(1) at the start.
            fc.SC(0)
        End Try
    End Sub

    Private Sub frmRFIDData_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        fc.CloseConnection()
    End Sub

    ''' <summary>
    ''' Starts with every control disabled. Reading and the data view are enabled only when the
    ''' reader of the configured type reports itself active.
    ''' </summary>
    Private Sub frmRFIDData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxActive(False)
        ButtonActive(0)
        If fc.Reader_Typ = TagReaderTyp.LF_Reader Then
            If fc.MyBTLF.Active Then
                btReadTag.Enabled = True
                btWrite.Enabled = False
                btCancel.Enabled = False
                ButtonActive(1)
            End If
        End If


        If fc.Reader_Typ = TagReaderTyp.HF_Reader Then
            If fc.RFID.IsActive Then
                btReadTag.Enabled = True
                btWrite.Enabled = False
                btCancel.Enabled = False
                ButtonActive(1)
            End If
        End If


        If fc.Reader_Typ = TagReaderTyp.UHF_Reader Then
            If fc.RFID.IsActive Then
                btReadTag.Enabled = True
                btWrite.Enabled = False
                btCancel.Enabled = False
                ButtonActive(1)
            End If
        End If


    End Sub

    ''' <summary>
    ''' State 0 disables everything, and state 1 allows only a new read and the data view. State 2
    ''' follows a successful read: write and cancel are enabled and DataItem is left as it was.
    ''' State 3 enables every control.
    ''' </summary>
    Private Sub ButtonActive(ByVal Index As Integer)
        Select Case Index
            Case 0
                btReadTag.Enabled = False
                btCancel.Enabled = False
                btWrite.Enabled = False
                DataItem.Enabled = False
            Case 1
                btReadTag.Enabled = True
                btCancel.Enabled = False
                btWrite.Enabled = False
                DataItem.Enabled = True
            Case 2
                btReadTag.Enabled = False
                btCancel.Enabled = True
                btWrite.Enabled = True
            Case 3
                btReadTag.Enabled = True
                btCancel.Enabled = True
                btWrite.Enabled = True
                DataItem.Enabled = True
        End Select
    End Sub

    Private Sub TextBoxActive(ByVal Active As Boolean)
        txtBox1.Enabled = Active
        txtBox2.Enabled = Active
        txtBox3.Enabled = Active
        txtBox4.Enabled = Active
        txtBox5.Enabled = Active
    End Sub

    ''' <summary>
    ''' Returns to the ready-to-read state without writing anything. The boxes keep their text but
    ''' are disabled.
    ''' </summary>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        fc.CloseConnection()
        TextBoxActive(False)
        ButtonActive(1)
    End Sub

    Private Sub ClearTextBoxes()
        txtBox1.Text = ""
        txtBox2.Text = ""
        txtBox3.Text = ""
        txtBox4.Text = ""
        txtBox5.Text = ""
    End Sub

    ''' <summary>
    ''' Writes the tag first and then the database, whatever the result of the tag write. Afterwards
    ''' the boxes are cleared and the form goes back to the ready-to-read state. The identifier in
    ''' txtBox1 is the database key, so it must still hold the value from the last read.
    ''' </summary>
    Private Sub btWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btWrite.Click
        Try
            ' Disabled for the whole operation to stop a second click from starting another write,
            ' and ButtonActive(1) keeps it disabled afterwards.
            btWrite.Enabled = False
            fc.SC(1)

            Dim t As String
            t = txtBox1.Text

            If fc.Reader_Typ = TagReaderTyp.LF_Reader Then
                WriteTagDataLF()
                WriteDataToDataBase(t)
                ClearTextBoxes()
                TextBoxActive(False)
                ButtonActive(1)
                fc.PlaySound()
            End If

            If fc.Reader_Typ = TagReaderTyp.HF_Reader Then
                fc.RFID.CheckReaderCTS()
                WriteTagDataHF()
                WriteDataToDataBase(t)
                ClearTextBoxes()
                TextBoxActive(False)
                ButtonActive(1)
                fc.PlaySound()
            End If


            If fc.Reader_Typ = TagReaderTyp.UHF_Reader Then
                fc.RFID.CheckReaderCTS()
                WriteTagDataHF()
                WriteDataToDataBase(t)
                ClearTextBoxes()
                TextBoxActive(False)
                ButtonActive(1)
                fc.PlaySound()
            End If


        Finally
            fc.SC(0)
        End Try
    End Sub


End Class
