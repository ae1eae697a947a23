Imports Ser_PH1202HLSeries

''' <summary>LS SASSY COLOR ADJUST: run up to the aging and cancelled there, then each remaining LD_CALIB step as the tool runs it.</summary>
Public Class LsAdjustTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    ''' <summary>
    ''' Reads the first 128 bytes as 64 little-endian 16-bit words, low byte first; for example,
    ''' bytes FF 03 give 3 * 256 + 255 = 1023.
    ''' </summary>
    Private Shared Function Words(image As Byte()) As Integer()
        Return Enumerable.Range(0, 64).Select(Function(i) image(2 * i) + image(2 * i + 1) * 256).ToArray()
    End Function

    ''' <summary>
    ''' Builds 32 descending values top * (32 - i) / 32, rounded away from zero; for example,
    ''' Table(972) runs 972, then 972 * 31 / 32 = 941.625 → 942, and ends at 972 / 32 = 30.375 → 30.
    ''' </summary>
    Private Shared Function Table(top As Integer) As Integer()
        Return Enumerable.Range(0, 32).Select(Function(i) CInt(Math.Round(top * (32 - i) / 32.0, MidpointRounding.AwayFromZero))).ToArray()
    End Function

    Private Shared Sub AdjustUntilCancelled(f As formMain)
        Dim cancel As New Timer With {.Interval = 500}
        AddHandler cancel.Tick, Sub()
                                    If f.btEXIT.Text = "CANCEL" Then cancel.Stop() : f.btEXIT.PerformClick()
                                End Sub
        cancel.Start()
        f.btLS_ADJUST.PerformClick()
        Assert.True(f.lbSTATUS.Text.StartsWith("CANCELED!!"), f.lbSTATUS.Text & " | " & String.Join(" | ", Messages))
        Assert.Equal("1", State("light"))
    End Sub

    <Fact>
    Public Sub LsAdjust_LV()
        Dim f = Ready("PH1202HL")
        AdjustUntilCancelled(f)
        For Each opt In {"/LV /CR", "/LV /CSY", "/LV /CSB"}
            Assert.True(CallPrivate(f, "execLD_CALIB", opt), opt)
        Next
        Assert.Equal("0", State("light"))
        Assert.True(CallPrivate(f, "execLD_CALIB", "/LV /DW"))
        Assert.True(CallPrivate(f, "cmdUART_LD_DRV_COPY", False))
        ' (920 + 1023) / 2 = 971.5 for blue's 800 at gain 1.
        Assert.Equal(Table(1023).Concat(Table(972)), Words(Eeprom()).Take(64))
        Assert.Equal(1, Eeprom()(&H3EF))
        Assert.Equal("1", State("memory_copies"))
    End Sub

    <Fact>
    Public Sub LsAdjust_DC_PassesCinemaGain()
        Dim f = Ready("NC1201L-A", True)
        Dim ldIni = Path.Combine(ToolDir, "Bin", "LD_CALIB.ini")
        ' Halves the gain in the copied LD_CALIB.ini, so the second table's top becomes 486, which
        ' matches 971.5 * 0.5 = 485.75 rounded.
        File.WriteAllText(ldIni, File.ReadAllText(ldIni).Replace("Gain=1", "Gain=0.5"))
        ' Only messages ending in "Correct?" get Yes; every other box gets OK.
        Answer = Function(m) If(m.EndsWith("Correct?"), "Yes", "OK")
        AdjustUntilCancelled(f)
        ' In DC mode the steps are passed without the /LV prefix.
        For Each opt In {"/CR", "/CSY", "/CSB", "/DW"}
            Assert.True(CallPrivate(f, "execLD_CALIB", opt), opt)
        Next
        ' The gain is expected back in the ini under the upper-case key GAIN.
        Assert.Contains("GAIN=0.5", File.ReadAllText(ldIni))
        Assert.Equal(Table(1023).Concat(Table(486)), Words(Eeprom()).Take(64))
    End Sub
End Class
