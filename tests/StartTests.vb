Public Class StartTests
    <Fact>
    Public Sub StartShowsDatabaseAndWritesDefaultSettings()
        Reset()
        SetReader("none", "", True)
        Dim main As frmMain = Nothing
        Run(Sub()
                main = fc
                Assert.Equal("RFID Demo V1.1 CE", fc.Text)
                Assert.Equal("Database: \TIDGarvetro.sdf", fc.lbDBInfo.Text)
                Assert.Equal("No Reader found", fc.lbReaderInfo.Text)
            End Sub)
        Assert.NotNull(main)
        Dim ini As String = File.ReadAllText(Path.Combine(Bin, "RFIDDemo.ini"))
        Assert.Contains("TitanPassword=00000000", ini)
        Assert.Contains("TagName=1 - HITAG S", ini)
        Assert.Contains("LFComport=1", ini)
        Assert.Contains("GarvetroDB=" & Bin & "\TIDGarvetro.sdf", ini)
    End Sub
End Class
