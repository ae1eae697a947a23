Imports Ser_PH1202HLSeries

Public Class OperationTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    ''' <summary>
    ''' Frame 03 8B 00 00 05, then the item and its seconds as four bytes, lowest first; SendFrame
    ''' appends the checksum. For example, 11 hours = 39600 s = 0x9AB0 gives B0 9A 00 00.
    ''' </summary>
    Private Shared Sub SetHour(item As Byte, seconds As Integer)
        Dim b = BitConverter.GetBytes(seconds)
        SendFrame(3, &H8B, 0, 0, 5, item, b(0), b(1), b(2), b(3))
    End Sub

    <Fact>
    Public Sub LensCenterStore_LV_OnlyWithLampOn()
        Dim f = Ready("PH1202HL")
        ' After frame 02 00 00 00 00 the store completes. After 02 01 00 00 00 the tool asks for
        ' the lamp instead, and the flag stays 1 from the first store.
        SendFrame(2, 0, 0, 0, 0)
        f.btSTORE_CENTER.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        Assert.Equal("1", State("lens_center_stored"))
        SendFrame(2, 1, 0, 0, 0)
        f.btSTORE_CENTER.PerformClick()
        Assert.Contains("Please lamp on!!", Messages)
        Assert.Equal("1", State("lens_center_stored"))
    End Sub

    <Fact>
    Public Sub LensCenterStore_DC()
        Dim f = Ready("NC1201L-A", True)
        SendFrame(2, 0, 0, 0, 0)
        Pump(3.5)
        f.btSTORE_CENTER_DC.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        Assert.Equal("1", State("lens_center_stored"))
    End Sub

    <Fact>
    Public Sub DataRead_SavesUsageMcgdAndHomePosition()
        Dim f = Ready("PH1202HL")
        SetHour(&HF, 3600 * 11)
        SetHour(&HE, 3600 * 12)
        SetHour(2, 3600 * 13)
        SetHour(3, 3600 * 14)
        SetHour(5, 3600 * 15)
        ' The length byte 0x17 = 23 counts the seven bytes after it (block 00 FD F8 01, size 0x10,
        ' two zeros) plus the 16 data bytes 01 to 10. In the next frame, 0x0B = 7 + 4 data bytes.
        SendFrame(New Byte() {1, &HFC, 0, 0, &H17, 0, &HFD, &HF8, 1, &H10, 0, 0}.Concat(Enumerable.Range(1, 16).Select(Function(i) CByte(i))).ToArray())
        SendFrame(1, &HFC, 0, 0, &HB, &H5C, 0, &HFA, 1, 4, 0, 0, &HA, &HB, &HC, &HD)
        f.btDATA_READ.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        Dim text = File.ReadAllText(Directory.GetFiles(Path.Combine(ToolDir, "File"), "PH1202HL_*.ini").Single())
        ' USAGE lists hours for items 0F, 0E, 02, 03, 0 and then 05; the fifth field is never set
        ' here, so it reads 0.
        Assert.Contains("USAGE=11,12,13,14,0,15", text)
        Assert.Contains("MCGD=0102030405060708090A0B0C0D0E0F10", text)
        Assert.Contains("HOMEPOS=0A0B0C0D", text)
    End Sub

    <Fact>
    Public Sub DataWrite_WritesChosenFileAndVerifies()
        Dim f = Ready("PH1202HL")
        PickFile = Path.Combine(Path.GetTempPath(), "data.ini")
        ' The write maps USAGE back the same way; the sixth field 6 becomes 6 * 3600 = 21600 s for
        ' item 05, and the fifth field 0 is not among the checked items.
        File.WriteAllText(PickFile, "[DATA]" & vbCrLf & "USAGE=1,2,3,4,0,6" & vbCrLf & "MCGD=F0E0D0C0B0A09080706050403020100F" & vbCrLf & "HOMEPOS=01020304" & vbCrLf)
        f.btDATA_WRITE.PerformClick()
        Assert.StartsWith("COMPLETE!!", f.lbSTATUS.Text)
        Assert.Equal({"3600", "7200", "10800", "14400", "21600"}, {"hour0F", "hour0E", "hour02", "hour03", "hour05"}.Select(Function(k) State(k)))
        Assert.Equal("f0e0d0c0b0a09080706050403020100f", State("block00fdf801"))
        Assert.Equal("01020304", State("block5c00fa01"))
    End Sub

    <Fact>
    Public Sub DataWrite_BadUsageLine_IsErr008()
        Dim f = Ready("PH1202HL")
        PickFile = Path.Combine(Path.GetTempPath(), "data.ini")
        ' A USAGE line with three fields instead of six makes the whole write fail with ERR:008.
        File.WriteAllText(PickFile, "[DATA]" & vbCrLf & "USAGE=1,2,3" & vbCrLf)
        f.btDATA_WRITE.PerformClick()
        Assert.Equal("ERR:008/Log file reading was failure!!", f.lbSTATUS.Text)
    End Sub

    <Fact>
    Public Sub Usage_ReadSetResetExit()
        Dim f = Ready("PH1202HL")
        SetHour(&HE, 3600 * 40)
        SetHour(2, 3600 * 50)
        Dim seen As New List(Of String)
        ' btUSAGE shows formUsage as a dialog, so this action runs from WhenShown's timer while
        ' the click is still waiting. The click returns only after the action presses EXIT.
        WhenShown("formUsage", Sub()
                                   Dim u = Global.Ser_PH1202HLSeries.My.MyProject.Forms.formUsage
                                   u.btREAD.PerformClick()
                                   seen.Add(u.lbSTATUS.Text & " " & u.lbDIFFUSER.Text & " " & u.lbLASER.Text)
                                   u.rbDIFFUSER.Checked = True
                                   u.sbMAIN.Value = 123
                                   u.btSET.PerformClick()
                                   seen.Add(u.lbSTATUS.Text & " " & State("hour0E"))
                                   ' Yes answers only the clear confirmation; every other box
                                   ' still gets OK.
                                   Answer = Function(m) If(m = "Changing Data Clear Now??", "Yes", "OK")
                                   u.btRESET.PerformClick()
                                   seen.Add(u.lbSTATUS.Text & " " & State("hour0E"))
                                   u.btEXIT.PerformClick()
                               End Sub)
        f.btUSAGE.PerformClick()
        ' Read shows 40 and 50 hours. Set stores 123 * 3600 = 442800 s for the diffuser, and after
        ' Reset item 0E holds 144000 s = 40 hours.
        Assert.Equal({"COMPLETE!! 40 50", "VERIFY OK!! 442800", "COMPLETE!! 144000"}, seen)
        Assert.Equal("READY!!", f.lbSTATUS.Text)
    End Sub

    <Fact>
    Public Sub Exit_RefusedWhileRunning()
        Dim f = Ready("PH1202HL")
        ' Under the nRUN status, Close must leave the window open; after nRUN_WAIT, EXIT disposes
        ' it.
        CallPrivate(f, "formUpdate", formMain.eMainStatus.nRUN)
        f.Close()
        Assert.False(f.IsDisposed)
        CallPrivate(f, "formUpdate", formMain.eMainStatus.nRUN_WAIT)
        f.btEXIT.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    ''' <summary>
    ''' START is not pressed here; the serial number dialog is shown directly and must return OK.
    ''' </summary>
    <Fact>
    Public Sub SerialNumber_WritesLastWord()
        StartProjector()
        OpenMain()
        WhenShown("formSNWrite", Sub()
                                     Dim s = Global.Ser_PH1202HLSeries.My.MyProject.Forms.formSNWrite
                                     s.txtSerial.Text = "S/N 12345678901234567"
                                     PressKey(s.txtSerial, Keys.Enter)
                                     ' The first entry's format error box has already been closed
                                     ' with the default OK; Yes from here on confirms the write of
                                     ' AB12.
                                     Answer = Function(m) "Yes"
                                     s.txtSerial.Text = "S/N *AB12*"
                                     PressKey(s.txtSerial, Keys.Enter)
                                 End Sub)
        Dim r = Global.Ser_PH1202HLSeries.My.MyProject.Forms.formSNWrite.ShowDialog()
        Assert.Equal(DialogResult.OK, r)
        Assert.Contains("Input data format error!!", Messages)
        Assert.Contains("Write Data = AB12" & vbCrLf & "Continue ?", Messages)
        Assert.Equal("AB12", State("serial_number"))
    End Sub
End Class
