Imports Ser_PH1202HLSeries

Public Class MemoryTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    <Fact>
    Public Sub BackUp_SavesDriverMemoryToFile()
        Dim f = Ready("PH1202HL")
        f.btEP_READ.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        ' OpenMain deletes the File folder, so Single() finds just this run's backup and fails on
        ' zero or several matches.
        Dim saved = Directory.GetFiles(Path.Combine(ToolDir, "File"), "MEMORY_PH1202HL_*.bin").Single()
        Assert.Equal(Eeprom().Take(128).ToArray(), File.ReadAllBytes(saved))
    End Sub

    <Fact>
    Public Sub Restore_WritesChosenFileAndCopies()
        Dim f = Ready("PH1202HL")
        Dim image = Eeprom().Take(128).ToArray()
        image(100) = 77
        PickFile = Path.Combine(Path.GetTempPath(), "restore.bin")
        File.WriteAllBytes(PickFile, image)
        f.btEP_WRITE.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        Assert.Equal(77, Eeprom()(100))
        Assert.Equal("1", State("memory_copies"))
    End Sub

    ''' <summary>
    ''' The header word is low + high * 256: 3 * 256 + 102 = 870, 3 * 256 + 255 = 1023 and 4 * 256 +
    ''' 102 = 1126. Each ERR:020 case quotes that word as Y. A 127-byte file fails earlier, on size,
    ''' with ERR:017.
    ''' </summary>
    <Theory>
    <InlineData("PH1202HL", 127, 255, 3, "ERR:017/Bin file size error!!")>
    <InlineData("PH1202HL", 128, 102, 3, "ERR:020/The file is incorrect(Y=870)!!")>
    <InlineData("NC1101L-A", 128, 255, 3, "ERR:020/The file is incorrect(Y=1023)!!")>
    <InlineData("NC1101L-A", 128, 102, 4, "ERR:020/The file is incorrect(Y=1126)!!")>
    Public Sub Restore_RejectsWrongSizeOrHeader(model As String, size As Integer, low As Byte, high As Byte, expected As String)
        Dim f = Ready(model)
        Dim before = State("eeprom")
        Dim image(size - 1) As Byte
        image(0) = low
        image(1) = high
        PickFile = Path.Combine(Path.GetTempPath(), "restore.bin")
        File.WriteAllBytes(PickFile, image)
        f.btEP_WRITE.PerformClick()
        Assert.Equal(expected, f.lbSTATUS.Text)
        Assert.Equal(before, State("eeprom"))
    End Sub
End Class
