Imports Ser_PH1202HLSeries

Public Class SettingsTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    <Fact>
    Public Sub LV_PortAndBaudChoices_AreWrittenToIni()
        StartProjector()
        Dim f = OpenMain()
        ' Choosing an item writes the ini straight away; no Enter or button press is needed.
        f.cmbBAUD.SelectedItem = "115200"
        Assert.Contains("BAUDRATE=115200", IniText())
        ' The port has to be in the list before SelectedItem can take it.
        f.cmbPORT.Items.Add("/dev/ttyUSB9")
        f.cmbPORT.SelectedItem = "/dev/ttyUSB9"
        Assert.Contains("PJ=/dev/ttyUSB9", IniText())
    End Sub

    <Fact>
    Public Sub DC_AddressAndPort_ConfirmedWithEnter_AreCheckedAndWritten()
        StartProjector()
        Dim f = OpenMain()
        ' In DC mode, cmbPORT holds the LAN address and cmbBAUD the TCP port, and both are taken
        ' only on Enter.
        SetDcMode(f)
        f.cmbPORT.Text = "127.0.0.2"
        PressKey(f.cmbPORT, Keys.Enter)
        Assert.Contains("LAN=127.0.0.2", IniText())
        ' Each bad address is refused and the box returns to the last accepted one. These four
        ' plus the bad port below make the five "Input data is incorrect!!" boxes counted at the
        ' end.
        For Each bad In {"127.0.1", "1.2.3.4.5", "a.b.c.d", ""}
            f.cmbPORT.Text = bad
            PressKey(f.cmbPORT, Keys.Enter)
            Assert.Equal("127.0.0.2", f.cmbPORT.Text)
        Next
        f.cmbBAUD.Text = "5000"
        PressKey(f.cmbBAUD, Keys.Enter)
        Assert.Contains("Port=5000", IniText())
        f.cmbBAUD.Text = "50a"
        PressKey(f.cmbBAUD, Keys.Enter)
        Assert.Equal("5000", f.cmbBAUD.Text)
        Assert.Equal(5, Messages.Where(Function(m) m = "Input data is incorrect!!").Count())
        Assert.DoesNotContain("LAN=127.0.1", IniText())
    End Sub
End Class
