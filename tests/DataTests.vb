Public Class DataTests
    Private Const TagID As String = "04A1B2C3D4"

    ''' <summary>Opens Read/Write Data with a HITAG S tag (type 1) before an LF reader.</summary>
    Private Sub RunData(ByVal Act As Action(Of frmRFIDData))
        Reset()
        File.WriteAllText(Path.Combine(Bin, "RFIDDemo.ini"), "TagType=1")
        ' The version names btrw-rw firmware, for which BTLF.FirmwareTypes gives "1356", so
        ' SelectTag accepts type 1; the 80 zero digits are 40 bytes, blocks 0 to 9 at 4 bytes
        ' each, before the 8 bytes that field 2 shows as ABCDEFGH.
        SetReader("LF", "BT-LF btrw-rw V2", True, "1 " & TagID & " - " & New String("0"c, 80) & "4142434445464748")
        Run(Sub() Dialog(Of frmRFIDData)(fc.btData, Act))
    End Sub

    ''' <summary>
    ''' Follows a user's order: read the tag, edit field 3, then write.
    ''' </summary>
    Private Sub Write(ByVal f As frmRFIDData, ByVal Field3 As String)
        f.btReadTag.PerformClick()
        f.txtBox3.Text = Field3
        f.btWrite.PerformClick()
    End Sub

    ''' <summary>The record count and the rows that the Data menu shows.</summary>
    Private Function Data(ByVal f As frmRFIDData) As String
        Dim shown As String = ""
        ' The count label comes first, then each row as its values joined by commas, as in
        ' "1|04A1B2C3D4,NEW,Field 3,,..."; with no DataSource, only the count is returned.
        Dialog(Of frmData)(f.DataItem, Sub(d)
                                           shown = d.CountLabel1.Text
                                           Dim table As DataTable = d.DataGrid1.DataSource
                                           If table IsNot Nothing Then
                                               For Each row As DataRow In table.Rows
                                                   shown &= "|" & String.Join(",", row.ItemArray)
                                               Next
                                           End If
                                       End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub ReadNewTagShowsTodayWriteInsertsRowAndExitCloses()
        RunData(Sub(f)
                    Assert.Equal("0", Data(f))
                    f.btReadTag.PerformClick()
                    Assert.Equal(TagID, f.txtBox1.Text)
                    Assert.Equal("ABCDEFGH", f.txtBox2.Text)
                    Assert.Equal(Today.ToShortDateString, f.txtBox5.Text)
                    f.txtBox2.Text = "NEW"
                    f.txtBox3.Text = "Field 3"
                    f.btWrite.PerformClick()
                    Assert.Matches("^1\|" & TagID & ",NEW,Field 3,,\d", Data(f))
                    f.btReadTag.PerformClick()
                    ' Field 2 comes back as NEW and five spaces, which is eight characters, the
                    ' width ABCDEFGH had when it was read.
                    Assert.Equal("NEW     ", f.txtBox2.Text)
                    Reply(DialogResult.Yes)
                    f.ExitItem.PerformClick()
                    Assert.False(f.Visible)
                    Assert.Null(fc.conn_bar)
                End Sub)
    End Sub

    <Fact>
    Public Sub ReadKnownTagFillsFieldsAndWriteUpdatesRow()
        RunData(Sub(f)
                    Write(f, "first")
                    f.btReadTag.PerformClick()
                    Assert.Equal("first", f.txtBox3.Text)
                    ' A tag already in the database shows a time here, where a new tag showed
                    ' today's date.
                    Assert.Equal(Now.ToShortTimeString, f.txtBox5.Text)
                    f.txtBox3.Text = "second"
                    f.btWrite.PerformClick()
                    Assert.StartsWith("1|" & TagID & ",ABCDEFGH,second,", Data(f))
                End Sub)
    End Sub

    <Fact>
    Public Sub CancelDropsTheEdit()
        RunData(Sub(f)
                    Write(f, "kept")
                    f.btReadTag.PerformClick()
                    f.txtBox3.Text = "dropped"
                    f.btCancel.PerformClick()
                    Assert.True(f.btReadTag.Enabled)
                    Assert.False(f.txtBox3.Enabled)
                    f.btReadTag.PerformClick()
                    Assert.Equal("kept", f.txtBox3.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub MissingDatabaseEndsAfterTheMessage()
        RunData(Sub(f)
                    ' Deleting the database after the form has opened makes the next read meet the
                    ' missing file, yet the tag ID is still shown.
                    File.Delete(Path.Combine(Bin, "TIDGarvetro.sdf"))
                    Reply()
                    f.btReadTag.PerformClick()
                    Assert.Equal({"DB NOT FOUND: " & Bin & "\TIDGarvetro.sdf"}, Messages)
                    Assert.Equal(TagID, f.txtBox1.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub MifareTagKeepsField2PaddedInBlock2()
        Reset()
        File.WriteAllText(Path.Combine(Bin, "RFIDDemo.ini"), "HF_Reader_Typ=1" & vbLf & "MifareKey=A0A1A2A3A4A5")
        ' The tag's secret equals the MifareKey setting, and nothing follows it, so its memory
        ' starts empty.
        SetReader("HF", "ID ISC.MR101 HF", True, "Mifare 00000000A1B2C3D4 A0A1A2A3A4A5 ")
        Run(Sub() Dialog(Of frmRFIDData)(fc.btData, Sub(f)
                                                        Assert.Equal("ISO 14443 (Mifare) - RW", f.lbInfo1.Text)
                                                        f.btReadTag.PerformClick()
                                                        Assert.Equal("00000000A1B2C3D4", f.txtBox1.Text)
                                                        f.txtBox2.Text = "Lot 7"
                                                        f.btWrite.PerformClick()
                                                        Assert.StartsWith("1|00000000A1B2C3D4,Lot 7,", Data(f))
                                                    End Sub))
        ' Writing block 2 of 16 bytes first pads the empty memory with 32 zero bytes (64 zero
        ' digits) for blocks 0 and 1; block 2 then holds the five bytes of "Lot 7" and eleven
        ' spaces (20).
        Assert.Contains("A0A1A2A3A4A5 " & New String("0"c, 64) & "4C6F7420372020202020202020202020", File.ReadAllText(Path.Combine(Bin, "Reader.txt")))
    End Sub
End Class
