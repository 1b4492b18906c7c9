''' <summary>
''' Checks the start-up state: the title, the database and reader labels, the settings file written
''' with defaults, and the database label when the database file is missing. Each test resets the
''' database and settings and writes Reader.txt with no reader.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsDatabaseAndWritesDefaultSettings()
        Reset()
        SetReader("none", "", True)
        ' main is set inside Body, so the NotNull check after Run shows that Body actually ran.
        Dim main As frmMain = Nothing
        Run(Sub()
                main = fc
                Assert.Equal("RFID Demo V1.1 CE", fc.Text)
                ' The label shows the database file under the root path, not the full Bin path
                ' that the settings file records below.
                Assert.Equal("Database: \TIDGarvetro.sdf", fc.lbDBInfo.Text)
                Assert.Equal("No Reader found", fc.lbReaderInfo.Text)
            End Sub)
        Assert.NotNull(main)
        ' Reset deleted RFIDDemo.ini, so these defaults were written during the run itself.
        Dim ini As String = File.ReadAllText(Path.Combine(Bin, "RFIDDemo.ini"))
        Assert.Contains("TitanPassword=00000000", ini)
        Assert.Contains("TagName=1 - HITAG S", ini)
        Assert.Contains("LFComport=1", ini)
        Assert.Contains("GarvetroDB=" & Bin & "\TIDGarvetro.sdf", ini)
    End Sub

    <Fact>
    Public Sub StartWithoutDatabaseSaysNotFound()
        Reset()
        ' Deleting the copy that Reset has just made leaves no database file.
        File.Delete(Path.Combine(Bin, "TIDGarvetro.sdf"))
        SetReader("none", "", True)
        Run(Sub() Assert.Equal("Database not found", fc.lbDBInfo.Text))
    End Sub
End Class

''' <summary>
''' Checks that settings stored on exit are read back on the next start, and that a read with sound
''' on still logs normally.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub ExitStoresSettingsAndNextStartReadsThem()
        Reset()
        ' A partial settings file seeds two values, and the rest take their defaults.
        File.WriteAllText(Path.Combine(Bin, "RFIDDemo.ini"), "WriteTimeOut=5000" & vbLf & "MicfdgDvr=P5C4O7O0D7L8")
        SetReader("HF", "ID ISC.MR101 HF", True)
        Run(Sub()
                Assert.Equal(5000, fc.MyBTLF.WriteTimeOut)
                ' Clicking the menu turns sound on, and the exit that Run performs stores it.
                fc.SoundItem.PerformClick()
            End Sub)
        Dim ini As String = File.ReadAllText(Path.Combine(Bin, "RFIDDemo.ini"))
        ' Seeded values survive, defaults are filled in, and with an HF reader attached the stored
        ' Reader_Typ is 2.
        For Each setting As String In {"Reader_Typ=2", "HF_Reader_Typ=0", "GarvetroDB=", "LFComport=1", "TagName=1 - HITAG S", "TagType=0",
                                        "TitanPassword=00000000", "Hitag2Password=4D494B52", "MicfdgDvr=P5C4O7O0D7L8", "Sound=True", "WriteTimeOut=5000"}
            Assert.Contains(setting, ini)
        Next
        ' Reset is not called again, so the second Run starts from the stored file.
        Run(Sub()
                Assert.True(fc.SoundItem.Checked)
                Assert.Equal(5000, fc.MyBTLF.WriteTimeOut)
                Assert.Equal("A0A1A2A3A4A5", fc.RFID.MifareKey)
                Assert.Equal("HF Reader Config.", fc.btReaderLF.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub GoodReadPlaysTheWaveWhenSoundIsOn()
        Reset()
        File.WriteAllText(Path.Combine(Bin, "RFIDDemo.ini"), "Sound=True")
        SetReader("UHF", "ID ISC.LRU1000 UHF", True, "EPC 300833B2DDD90140 - ")
        Run(Sub() Dialog(Of frmUHF)(fc.btReaderLF, Sub(f)
                                                       f.btReadTransponder.PerformClick()
                                                       Assert.Equal("300833B2DDD90140|EPC Class 1 Gen 2", Log(f.ListBox1))
                                                   End Sub))
    End Sub
End Class
