Imports Ser_PH1202HLSeries

Public Class StartTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    <Fact>
    Public Sub Start_LoadsIniAndListsPorts()
        StartProjector()
        Dim f = OpenMain()
        Assert.Equal("START Button Click!!", f.lbINFO.Text)
        Assert.Contains("/dev/ttyUSB0", f.cmbPORT.Items.Cast(Of Object).Select(Function(x) CStr(x)))
        Assert.Equal("/dev/ttyUSB0", f.cmbPORT.Text)
        Assert.Equal("38400", f.cmbBAUD.Text)
    End Sub
End Class
