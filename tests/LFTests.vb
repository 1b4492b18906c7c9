''' <summary>
''' Checks the LF reader dialog: the tag types offered for each firmware, reading, continuous
''' reading, power-down handling, block writes and the Titan and Hitag2 password menus. RunLF resets
''' the database and settings, writes Reader.txt with an LF reader of the given version string,
''' power on and the given tag lines, then runs the program and opens frmLF from the main form's
''' reader button. Tag1 and Titan are such tag lines. Some tests read Reader.txt again after Run
''' returns, because the writes and password changes end up in its tag lines.
''' </summary>
Public Class LFTests
    Private Const Tag1 As String = "1 04A1B2C3D4 - "
    Private Const Titan As String = "7 00AABBCCDD 00000000 "

    Private Sub RunLF(ByVal Version As String, ByVal Act As Action(Of frmLF), ByVal ParamArray Tags() As String)
        Reset()
        SetReader("LF", Version, True, Tags)
        Run(Sub() Dialog(Of frmLF)(fc.btReaderLF, Act))
    End Sub

    <Fact>
    Public Sub TagTypesFollowFirmwareAndBlockControlsFollowType()
        ' The version string decides which tag types the list offers; this one yields types 0, 2
        ' and 4.
        RunLF("BT-LF btrw-hdx V1", Sub(f)
                                       Assert.Equal({"Typ 0 - EM 41xx (UNIQUE) - RO", "Typ 2 - FDX-B ISO 11784/5 - RO", "Typ 4 - HDX Transponder (TI) - RW"}, f.TagView.Items.Cast(Of String))
                                       f.TagView.SelectedIndex = 1
                                       ' Index 1 is the "Typ 2" entry, and the stored TagType is
                                       ' 2, not 1.
                                       Assert.Equal(2, fc.TagType)
                                       ' The read-only type at index 1 disables block read/write.
                                       ' The read/write type at index 2 enables it, with 16-digit
                                       ' data.
                                       Assert.False(f.btReadWriteData.Enabled)
                                       f.TagView.SelectedIndex = 2
                                       Assert.True(f.btReadWriteData.Enabled)
                                       Assert.Equal(16, f.txtData.MaxLength)
                                   End Sub)
    End Sub

    <Fact>
    Public Sub ReadTransponderFindsTagOrNone()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      ' Tag1 is read under the type at index 0. Under index 1 the
                                      ' same tag gives the "No Transponder selected" line with
                                      ' code -1.
                                      f.TagView.SelectedIndex = 0
                                      f.btReadTransponder.PerformClick()
                                      Assert.EndsWith("TAG-Nr. :04A1B2C3D4", Log(f.ListBox1))
                                      f.TagView.SelectedIndex = 1
                                      f.btReadTransponder.PerformClick()
                                      Assert.EndsWith("[- 1 ] No Transponder selected", Log(f.ListBox1))
                                  End Sub, Tag1)
    End Sub

    <Fact>
    Public Sub ContinuousReadRunsUntilUncheckedOrClosed()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      f.TagView.SelectedIndex = 0
                                      f.cbConti.Checked = True
                                      ' This step unchecks the box once three lines are logged. It
                                      ' runs from the timer while the click below is still
                                      ' reading, and the click returns only after the read has
                                      ' stopped.
                                      Expect(Function() f.ListBox1.Items.Count >= 3, Sub() f.cbConti.Checked = False)
                                      f.btReadTransponder.PerformClick()
                                      ' Only the start line and the first two reads are checked,
                                      ' since further reads may be logged before the uncheck takes
                                      ' effect.
                                      Assert.StartsWith("Start Continues Read|TAG-Nr. :04A1B2C3D4|TAG-Nr. :04A1B2C3D4", Log(f.ListBox1))
                                      Assert.True(f.btReadTransponder.Enabled)
                                      ' A second continuous read is then started, and the dialog
                                      ' is closed while it runs.
                                      CloseDuringContinuousRead(f, f.cbConti, f.btReadTransponder)
                                  End Sub, Tag1)
    End Sub

    <Fact>
    Public Sub ReadTransponderWithoutPowerReportsPowerDown()
        ' This test is built by hand instead of through RunLF, so that the main form's reader
        ' label can be checked with power off before the dialog opens.
        Reset()
        SetReader("LF", "BT-LF btrw-ti V3", False, Tag1)
        Run(Sub()
                Assert.Equal("No Signal found", fc.lbReaderInfo.Text)
                Dialog(Of frmLF)(fc.btReaderLF, Sub(f)
                                                     f.btReadTransponder.PerformClick()
                                                     ' With power off, the read logs error code -99
                                                     ' followed by the power-down line.
                                                     Assert.EndsWith("[- 99] Reader-Error|Reader = Power Down", Log(f.ListBox1))
                                                 End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub VersionIsLoggedThenClearAndClose()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      Assert.Equal("Port ON", fc.lbPower.Text)
                                      ' Checking and then unchecking the main form's box turns the
                                      ' power check off, in the label and in MyBTLF.
                                      fc.CheckBox1.CheckState = CheckState.Checked
                                      fc.CheckBox1.CheckState = CheckState.Unchecked
                                      Assert.Equal("Powercheck = OFF", fc.lbPowerCheck.Text)
                                      Assert.False(fc.MyBTLF.PowerCheck)
                                      f.btGetVersion.PerformClick()
                                      ' The version line is the version string from Reader.txt,
                                      ' unchanged.
                                      Assert.Equal("BT-LF btrw-rw V2", Log(f.ListBox1))
                                      f.ClearItem.PerformClick()
                                      Assert.Equal("", Log(f.ListBox1))
                                      ' Queued before the Exit click so that its confirmation box
                                      ' is answered Yes.
                                      Reply(DialogResult.Yes)
                                      f.ExitItem.PerformClick()
                                      Assert.False(f.Visible)
                                  End Sub)
    End Sub

    <Fact>
    Public Sub BlockWriteThenReadAndLengthError()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      f.TagView.SelectedIndex = 0
                                      f.NumBlock.Value = 5
                                      f.cbReadWriteBox.SelectedIndex = 1
                                      ' Block 5 receives the 8 hex digits CAFE0123. The "CAFE"
                                      ' below has only 4 digits and is refused.
                                      f.txtData.Text = "CAFE0123"
                                      f.btReadWriteData.PerformClick()
                                      Assert.EndsWith("Write OK", Log(f.ListBox1))
                                      f.txtData.Text = "CAFE"
                                      f.btReadWriteData.PerformClick()
                                      Assert.EndsWith("Block length Error", Log(f.ListBox1))
                                      f.cbReadWriteBox.SelectedIndex = 0
                                      f.btReadWriteData.PerformClick()
                                      ' Read mode fills txtData from block 5 again.
                                      Assert.Equal("CAFE0123", f.txtData.Text)
                                  End Sub, Tag1)
        ' After Run returns, the tag line in Reader.txt must hold the written data: 40 zeros for
        ' blocks 0 to 4 at 8 digits each, then CAFE0123 for block 5.
        Assert.Contains("tag=1 04A1B2C3D4 - " & New String("0"c, 40) & "CAFE0123", File.ReadAllText(Path.Combine(Bin, "Reader.txt")))
    End Sub

    <Fact>
    Public Sub TitanPasswordChangesOnSelectedTagOnly()
        RunLF("BT-LF btrw-ti V3", Sub(f)
                                      ' For this firmware, index 2 enables the Titan password
                                      ' menu.
                                      f.TagView.SelectedIndex = 2
                                      Assert.True(f.TitanPassItem.Enabled)
                                      ' Before any read, no tag is selected. ChangePassword
                                      ' answers two boxes, so the confirmation is Messages(0) and
                                      ' the refusal is Messages(1).
                                      ChangePassword(f.TitanPassItem, "12345678")
                                      Assert.Equal("No Transponder selected", Messages(1))
                                      f.btReadTransponder.PerformClick()
                                      ' After a read has selected the tag, the change goes
                                      ' through; this second pair of boxes is Messages(2) and
                                      ' Messages(3).
                                      ChangePassword(f.TitanPassItem, "12345678")
                                      Assert.Equal("OK", Messages(3))
                                      f.btReadTransponder.PerformClick()
                                      Assert.Equal("12345678", fc.MyBTLF.TitanPassword)
                                  End Sub, Titan)
        ' The new password replaces the 00000000 in the Titan tag line.
        Assert.Contains("tag=7 00AABBCCDD 12345678", File.ReadAllText(Path.Combine(Bin, "Reader.txt")))
    End Sub

    ''' <summary>
    ''' Queues a Yes for the first box that the change shows and an OK for the next. Tick runs only
    ''' the first ready step on each tick, in queue order, so the Yes answers the earlier box.
    ''' OldPassword fills the first field only when it is given.
    ''' </summary>
    Private Sub ChangePassword(ByVal Item As MenuItem, ByVal NewPassword As String, Optional ByVal OldPassword As String = Nothing)
        Dialog(Of frmPassword)(Item, Sub(p)
                                         If OldPassword IsNot Nothing Then p.txtPassword1.Text = OldPassword
                                         p.txtPassword2.Text = NewPassword
                                         Reply(DialogResult.Yes)
                                         Reply()
                                         p.btChange.PerformClick()
                                     End Sub)
    End Sub

    <Fact>
    Public Sub Hitag2PasswordChangeNeedsTheTagsPassword()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      f.TagView.SelectedIndex = 2
                                      f.btReadTransponder.PerformClick()
                                      ChangePassword(f.Hitag2Item, "22222222")
                                      ' Without the tag's password 11111111 the change is refused
                                      ' with code -5; the next call passes it as the old password
                                      ' and succeeds.
                                      Assert.Equal("[- 5]Error", Messages(1))
                                      ChangePassword(f.Hitag2Item, "22222222", "11111111")
                                      Assert.Equal("OK", Messages(3))
                                      Assert.Equal("22222222", fc.MyBTLF.Hitag2Password)
                                  End Sub, "5 0011223344 11111111 ")
    End Sub

    <Fact>
    Public Sub ShowEventsLogsReaderTraffic()
        RunLF("BT-LF btrw-rw V2", Sub(f)
                                      f.TagView.SelectedIndex = 0
                                      f.btReadTransponder.PerformClick()
                                      ' Turning on events makes later reads log the sent and
                                      ' received traffic, so only the second read shows TX and RX
                                      ' lines between the two tag lines.
                                      f.EventItem.PerformClick()
                                      f.btReadTransponder.PerformClick()
                                      Assert.Equal("TAG-Nr. :04A1B2C3D4|TX S1|RX 04A1B2C3D4|TAG-Nr. :04A1B2C3D4", Log(f.ListBox1))
                                  End Sub, Tag1)
    End Sub
End Class
