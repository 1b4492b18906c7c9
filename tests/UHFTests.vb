''' <summary>
''' Checks the UHF dialog: reading a 24-digit EPC, a block write read back, a continuous read ended
''' by closing the dialog, and the version and clear menus. Each test resets the database and
''' settings, writes Reader.txt with a UHF reader, and runs the program with frmUHF opened from the
''' main form's reader button.
''' </summary>
Public Class UHFTests
    <Fact>
    Public Sub ReadTransponderAndBlockWriteThenReadOn24DigitUID()
        Reset()
        SetReader("UHF", "ID ISC.LRU1000 UHF", True, "EPC 300833B2DDD9014000000001 - ")
        Run(Sub()
                Assert.Equal("UHF Reader Config.", fc.btReaderLF.Text)
                Dialog(Of frmUHF)(fc.btReaderLF, Sub(f)
                                                     f.btReadTransponder.PerformClick()
                                                     ' The full 24-digit EPC appears unshortened,
                                                     ' followed by the type line.
                                                     Assert.Equal("300833B2DDD9014000000001|EPC Class 1 Gen 2", Log(f.ListBox1))
                                                     f.cbReadWriteBox.SelectedIndex = 1
                                                     f.NumBlock.Value = 2
                                                     ' The written text includes the non-hex letters G
                                                     ' and H, and the write is still expected to succeed.
                                                     f.txtData.Text = "ABCDEFGH"
                                                     f.btReadWriteData.PerformClick()
                                                     Assert.EndsWith("Write = OK", Log(f.ListBox1))
                                                     f.cbReadWriteBox.SelectedIndex = 0
                                                     ' Clearing the box first means the equality below
                                                     ' can only hold if the read filled it from block 2.
                                                     f.txtData.Text = ""
                                                     f.btReadWriteData.PerformClick()
                                                     Assert.Equal("ABCDEFGH", f.txtData.Text)
                                                 End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub ContinuousReadEndsWhenTheDialogCloses()
        Reset()
        SetReader("UHF", "ID ISC.LRU1000 UHF", True)
        ' No tag lines are written, and closing the dialog must still end the continuous read.
        Run(Sub() Dialog(Of frmUHF)(fc.btReaderLF, Sub(f) CloseDuringContinuousRead(f, f.cbConti, f.btReadTransponder)))
    End Sub

    <Fact>
    Public Sub VersionShowsReaderInfoThenClearAndClose()
        Reset()
        SetReader("UHF", "ID ISC.LRU1000 UHF", True)
        Run(Sub() Dialog(Of frmUHF)(fc.btReaderLF, Sub(f)
                                                       f.btGetVersion.PerformClick()
                                                       ' With no tag lines, the reader reports zero
                                                       ' transponders in the field.
                                                       Assert.Equal("Port: 1|Reader: UHF|ID ISC.LRU1000 UHF|Transponders in field: 0", Log(f.ListBox1))
                                                       ' In this dialog, MenuItem1 clears the log, as
                                                       ' ClearItem does in the other dialogs.
                                                       f.MenuItem1.PerformClick()
                                                       Assert.Equal("", Log(f.ListBox1))
                                                       Reply(DialogResult.Yes)
                                                       f.ExitItem.PerformClick()
                                                       Assert.False(f.Visible)
                                                   End Sub))
    End Sub
End Class
