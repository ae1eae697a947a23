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

    <Fact>
    Public Sub Start_WithoutModelList_IsErr005()
        StartProjector()
        ' An ini with only the COMM section and no model list fails on opening with ERR:005.
        Dim f = OpenMain("[COMM]" & vbCrLf & "PJ=/dev/ttyUSB0" & vbCrLf)
        Assert.Equal("ERR:005/File reading was failure!!", f.lbSTATUS.Text)
    End Sub

    <Fact>
    Public Sub StartButton_LV_FindsModelFromPowerSave()
        StartProjector("NC1101L-A", "save")
        Dim f = OpenMain()
        f.btSTART.PerformClick()
        Assert.Equal("READY!!", f.lbSTATUS.Text)
        Assert.Equal("NC1101L-A", f.lbMODEL.Text)
        Assert.Equal("0", State("power"))
    End Sub

    <Fact>
    Public Sub StartButton_LampOn_AsksForStandByAndLeavesExitUsable()
        ' With the lamp on, START stops at the stand-by request, the info line keeps its prompt
        ' and EXIT must still close the window.
        StartProjector(power:="on")
        Dim f = OpenMain()
        f.btSTART.PerformClick()
        Assert.Contains("Please set normal stand-by mode!!", Messages)
        Assert.Equal("START Button Click!!", f.lbINFO.Text)
        f.btEXIT.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub StartButton_DC_MatchesModelDcList()
        Dim f = Ready("NC1201L-A", True)
        Assert.Equal("NC1201L-A", f.lbMODEL.Text)
    End Sub

    <Fact>
    Public Sub StartButton_OtherModel_IsErr011()
        ' A model on neither list stops START with ERR:011.
        StartProjector("XY9999")
        Dim f = OpenMain()
        f.btSTART.PerformClick()
        Assert.Equal("ERR:011/Not target model!!", f.lbSTATUS.Text)
    End Sub
End Class
