''' <summary>
''' Sends the handheld trigger keys straight into the program's message filter and checks which of
''' them start a read in the LF and HF dialogs.
''' </summary>
Public Class TriggerTests
    ''' <summary>Presses the handheld key F1 (TRIGGER1) to F4 (TRIGGER4) in the program.</summary>
    Private Sub Press(ByVal Trigger As Integer)
        ' &H100 is the Windows key-down message. &H6F + 1 is &H70, the F1 virtual key, so Trigger
        ' 4 gives F4.
        Application.FilterMessage(Message.Create(fc.Handle, &H100, New IntPtr(&H6F + Trigger), IntPtr.Zero))
    End Sub

    <Fact>
    Public Sub Trigger1ReadsInLFDialogAndTrigger2DoesNot()
        Reset()
        SetReader("LF", "BT-LF btrw-rw V2", True, "1 04A1B2C3D4 - ")
        Run(Sub() Dialog(Of frmLF)(fc.btReaderLF, Sub(f)
                                                      ' F2 leaves the log empty, while F1 reads the tag
                                                      ' number.
                                                      Press(2)
                                                      Assert.Equal("", Log(f.ListBox1))
                                                      Press(1)
                                                      Assert.StartsWith("TAG-Nr. :04A1B2C3D4", Log(f.ListBox1))
                                                  End Sub))
    End Sub

    <Fact>
    Public Sub OnePressReadsOnceInHFDialog()
        Reset()
        SetReader("HF", "ID ISC.MR101 HF", True, "ISO15693 E004010012345678 - ")
        Run(Sub() Dialog(Of frmHF)(fc.btReaderLF, Sub(f)
                                                      Press(4)
                                                      ' Exactly two lines are expected, so a single press
                                                      ' must read only once.
                                                      Assert.Equal("E004010012345678|ISO 15693", Log(f.ListBox1))
                                                  End Sub))
    End Sub
End Class
