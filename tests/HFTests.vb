''' <summary>
''' Checks the HF reader dialog through its buttons and menus. RunHF resets the database and
''' settings, writes Reader.txt with an HF reader, its power flag and the given tag lines, then
''' starts the program through Run and opens frmHF from the main form's reader button. Each test's
''' action runs on that open dialog, which Dialog closes afterwards. The Iso and Mifare constants
''' are tag lines written to Reader.txt, and Messages collects the texts of the message boxes that
''' Reply answers.
''' </summary>
Public Class HFTests
    Private Const Iso As String = "ISO15693 E004010012345678 - "
    Private Const Mifare As String = "Mifare 00000000A1B2C3D4 A0A1A2A3A4A5 "

    ''' <summary>
    ''' Reset must come before SetReader and Run so that each start sees an empty database and no
    ''' settings file. A false Power lets a test see the reader report power down before the dialog
    ''' has done anything.
    ''' </summary>
    Private Sub RunHF(ByVal Power As Boolean, ByVal Act As Action(Of frmHF), ByVal ParamArray Tags() As String)
        Reset()
        SetReader("HF", "ID ISC.MR101 HF", Power, Tags)
        Run(Sub() Dialog(Of frmHF)(fc.btReaderLF, Act))
    End Sub

    <Fact>
    Public Sub TagTypeChoiceSetsMifareMenuAndLength()
        ' No tags are written, so only the type selection is exercised: index 1 switches the
        ' stored HF reader type to 1 and enables the Mifare key menu.
        RunHF(True, Sub(f)
                        Assert.Equal(0, fc.HF_Reader_Typ)
                        Assert.False(f.MifareItem.Enabled)
                        f.TagView.SelectedIndex = 1
                        Assert.Equal(1, fc.HF_Reader_Typ)
                        Assert.True(f.MifareItem.Enabled)
                        ' Mifare blocks take 16 hex digits, twice the 8 that the ISO 15693 write
                        ' below asks for.
                        Assert.Equal(16, f.txtData.MaxLength)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ReadTransponderShowsUIDAndType()
        RunHF(True, Sub(f)
                        Assert.Equal("ID ISC.MR101 HF", f.lbReaderInfo.Text)
                        f.btReadTransponder.PerformClick()
                        ' Log joins the list lines with "|", so this expects exactly two lines:
                        ' the UID from the Iso tag line and its type.
                        Assert.Equal("E004010012345678|ISO 15693", Log(f.ListBox1))
                    End Sub, Iso)
    End Sub

    <Fact>
    Public Sub ContinuousReadEndsWhenTheDialogCloses()
        ' CloseDuringContinuousRead fails if the continuous-read box is still checked after the
        ' dialog is closed in the middle of the read.
        RunHF(True, Sub(f) CloseDuringContinuousRead(f, f.cbConti, f.btReadTransponder), Iso)
    End Sub

    <Fact>
    Public Sub VersionShowsReaderInfoThenClearAndClose()
        RunHF(True, Sub(f)
                        f.btGetVersion.PerformClick()
                        Assert.Equal("Port: 1|Reader: HF|ID ISC.MR101 HF|Transponders in field: 1", Log(f.ListBox1))
                        f.ClearItem.PerformClick()
                        Assert.Equal("", Log(f.ListBox1))
                        ' The exit click shows a confirmation box, so a Yes answer is queued
                        ' before the click and the timer step answers it; otherwise the run would
                        ' wait for the 60-second timeout.
                        Reply(DialogResult.Yes)
                        f.ExitItem.PerformClick()
                        Assert.False(f.Visible)
                    End Sub, Iso)
    End Sub

    <Fact>
    Public Sub ReadTransponderWithoutPowerReinitsReader()
        RunHF(False, Sub(f)
                         ' Reader.txt is rewritten with power on after the program has started
                         ' powered down. The reinit that the first read ends with therefore finds
                         ' a working reader, and the second read succeeds.
                         SetReader("HF", "ID ISC.MR101 HF", True, Iso)
                         f.btReadTransponder.PerformClick()
                         ' The first read finds no UID, logs the power-down state twice and ends
                         ' by initialising the reader again.
                         Assert.Equal("No UID found|Reader power down|Reader = Power Down|Reader = Power Down|InitReaderHF", Log(f.ListBox1))
                         f.btReadTransponder.PerformClick()
                         Assert.EndsWith("InitReaderHF|E004010012345678|ISO 15693", Log(f.ListBox1))
                     End Sub, Iso)
    End Sub

    <Fact>
    Public Sub Iso15693BlockWriteThenReadAndLengthError()
        RunHF(True, Sub(f)
                        ' In the read/write box, index 1 selects writing and index 0 selects
                        ' reading.
                        f.cbReadWriteBox.SelectedIndex = 1
                        f.txtData.Text = "1234"
                        f.btReadWriteData.PerformClick()
                        ' "1234" has 4 digits, short of the 8 that a block needs, so only the
                        ' error line is logged.
                        Assert.Equal("Error. Text need 8 digits Hex", Log(f.ListBox1))
                        f.NumBlock.Value = 3
                        f.txtData.Text = "89ABCDEF"
                        f.btReadWriteData.PerformClick()
                        Assert.EndsWith("Write = OK", Log(f.ListBox1))
                        f.cbReadWriteBox.SelectedIndex = 0
                        ' The read refills txtData from block 3, which should still hold the
                        ' "89ABCDEF" written above.
                        f.btReadWriteData.PerformClick()
                        Assert.Equal("89ABCDEF", f.txtData.Text)
                    End Sub, Iso)
    End Sub

    <Fact>
    Public Sub MifareNeedsTheTagsKey()
        RunHF(True, Sub(f)
                        f.TagView.SelectedIndex = 1
                        f.cbReadWriteBox.SelectedIndex = 1
                        f.NumBlock.Value = 4
                        f.txtData.Text = "0123456789ABCDEF"
                        ' The Mifare tag line carries the key A0A1A2A3A4A5, so a write under
                        ' FFFFFFFFFFFF fails authentication.
                        SetKey(f, "FFFFFFFFFFFF")
                        f.btReadWriteData.PerformClick()
                        Assert.EndsWith("Mifare authentication error|Write = ERROR", Log(f.ListBox1))
                        SetKey(f, "A0A1A2")
                        ' A six-digit key is refused with a message box, which the Reply queued by
                        ' SetKey answers. The stored key stays at the previous FFFFFFFFFFFF.
                        Assert.Equal("Error. Text need 12 digits Hex", Messages(0))
                        Assert.Equal("FFFFFFFFFFFF", fc.RFID.MifareKey)
                        SetKey(f, "A0A1A2A3A4A5")
                        f.btReadWriteData.PerformClick()
                        Assert.EndsWith("Write = OK", Log(f.ListBox1))
                        f.cbReadWriteBox.SelectedIndex = 0
                        f.btReadWriteData.PerformClick()
                        Assert.Equal("0123456789ABCDEF", f.txtData.Text)
                    End Sub, Mifare)
    End Sub

    ''' <summary>
    ''' Opens the key dialog from the Mifare menu, enters Key and presses change. A Reply is queued
    ''' only when the key is not 12 characters long, because only that case shows an error box that
    ''' would otherwise stall the run until the timeout.
    ''' </summary>
    Private Sub SetKey(ByVal f As frmHF, ByVal Key As String)
        Dialog(Of frmMifareKey)(f.MifareItem, Sub(k)
                                                  k.txtKey.Text = Key
                                                  If Key.Length <> 12 Then Reply()
                                                  k.btChange.PerformClick()
                                              End Sub)
    End Sub
End Class
