''' <summary>
''' Checks which reader the program finds at start and on a manual init. Each case writes
''' Reader.txt, runs the program and reads the main form's labels and reader button once the
''' start-up probe has ended.
''' </summary>
Public Class ReaderTests
    <Theory>
    <InlineData("LF", "BT-LF btrw-rw V2", "LF-Reader", "Reader: BT-LF btrw-rw V2", "LF Reader Config.")>
    <InlineData("HF", "ID ISC.MR101 HF", "HF-Reader", "ID ISC.MR101 HF", "HF Reader Config.")>
    <InlineData("UHF", "ID ISC.LRU1000 UHF", "UHF-Reader", "ID ISC.LRU1000 UHF", "UHF Reader Config.")>
    <InlineData("none", "", "UHF-Reader", "No Reader found", "Reader Config.")>
    Public Sub StartFindsTheAttachedReader(ByVal Reader As String, ByVal Version As String, ByVal Typ As String, ByVal Info As String, ByVal Button As String)
        Reset()
        SetReader(Reader, Version, True)
        Run(Sub()
                Assert.Equal(Typ, fc.lbReaderTyp.Text)
                Assert.Equal(Info, fc.lbReaderInfo.Text)
                Assert.Equal(Button, fc.btReaderLF.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub InitReaderProbesTheStoredTypeOnly()
        Reset()
        SetReader("HF", "ID ISC.MR101 HF", True)
        Run(Sub()
                ' Reader.txt switches to UHF after an HF start. The first init still looks only
                ' for HF, finds nothing and resets Reader_Typ to 0; the second init then finds the
                ' UHF reader. Each Expect waits until the Init menu is enabled again.
                SetReader("UHF", "ID ISC.LRU1000 UHF", True)
                fc.InitItem.PerformClick()
                Expect(Function() fc.InitItem.Enabled, Sub()
                                                          Assert.Equal("No Reader found", fc.lbReaderInfo.Text)
                                                          Assert.Equal(0, fc.Reader_Typ)
                                                          fc.InitItem.PerformClick()
                                                          Expect(Function() fc.InitItem.Enabled, Sub() Assert.Equal("UHF Reader Config.", fc.btReaderLF.Text))
                                                      End Sub)
            End Sub)
    End Sub
End Class
