Imports System.Net
Imports System.Net.Sockets
Imports Ser_PH1202HLSeries

''' <summary>The rules the jobs rest on: sendCmd_PJ's checksum and ack matching, ini lists, End.csv, hour encoding.</summary>
Public Class RulesTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProjector()
    End Sub

    ''' <summary>Sends cmd over TCP to a peer that takes its 7 bytes and answers reply (or nothing).</summary>
    Private Shared Function SendToPeer(cmd As String, ack As String, reply As Byte(), ByRef received As Byte()) As Boolean
        ' Port 0 lets the system pick a free port. The peer thread reads exactly the seven command
        ' bytes, optionally replies, then keeps the socket open for 12 s, so a missing reply shows
        ' as silence rather than a closed connection. The background flag keeps that thread from
        ' holding the test run. received is set in Finally, so the caller gets the bytes even when
        ' an assert throws.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim got(6) As Byte
        Dim t As New Threading.Thread(Sub()
                                          Using c = listener.AcceptTcpClient()
                                              Dim n = 0
                                              While n < 7
                                                  n += c.GetStream().Read(got, n, 7 - n)
                                              End While
                                              If reply IsNot Nothing Then c.GetStream().Write(reply, 0, reply.Length)
                                              Threading.Thread.Sleep(12000)
                                          End Using
                                      End Sub)
        t.IsBackground = True
        t.Start()
        pIPAddress = "127.0.0.1"
        pLan_Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Try
            Assert.True(ComOpen_PJ(True))
            Return sendCmd_PJ(True, cmd, ack)
        Finally
            ComClose_PJ(True)
            listener.Stop()
            received = got
        End Try
    End Function

    <Fact>
    Public Sub SendCmd_ChecksumAndAckMatching()
        Dim got() As Byte = Nothing
        ' CKS becomes the low byte of the sum: FF + 02 + 00 + 00 + 01 + 7F = 0x181 → 0x81.
        ' Positions marked xx accept any byte, so 09 09 and 55 still match.
        Assert.True(SendToPeer("FF 02 00 00 01 7F CKS", "21 CE xx xx 02 31 00 xx", {&H21, &HCE, 9, 9, 2, &H31, 0, &H55}, got))
        Assert.Equal(New Byte() {&HFF, 2, 0, 0, 1, &H7F, &H81}, got)
        ' Here the reply's seventh byte is 01 where the pattern wants 00, so the call fails with
        ' 108; with no reply at all it fails with 102.
        Assert.False(SendToPeer("01 CE 00 00 01 31 CKS", "21 CE xx xx 02 31 00 xx", {&H21, &HCE, 0, 0, 2, &H31, 1, 0}, got))
        Assert.Equal("108", pErrorCode)
        Assert.False(SendToPeer("01 CE 00 00 01 31 CKS", "21 CE xx xx 02 31 00 xx", Nothing, got))
        Assert.Equal("102", pErrorCode)
    End Sub

    <Fact>
    Public Sub GetMyIniKeyNum_ReadsNumberedKeysUntilTheFirstGap()
        Dim ini = Path.Combine(Path.GetTempPath(), "keys.ini")
        ' Section and key lookup ignore case (m1 is found as M1). Reading stops at the gap at M3,
        ' so M4 is never returned.
        File.WriteAllText(ini, "[MODEL]" & vbCrLf & "m1=A" & vbCrLf & "M2=B" & vbCrLf & "M4=D" & vbCrLf)
        Assert.Equal({"A", "B"}, GetMyIniKeyNum(ini, "model", "M"))
        ' Starting at index 2 returns only B; a missing section yields the single value _ERR_.
        Assert.Equal({"B"}, GetMyIniKeyNum(ini, "MODEL", "M", 2))
        Assert.Equal({"_ERR_"}, GetMyIniKeyNum(ini, "MODEL_DC", "M"))
    End Sub

    <Fact>
    Public Sub EndCsv_WrittenAndReadBack()
        pEND_CSV = Path.Combine(Path.GetTempPath(), "endcsv", "End.csv")
        Dim ok As Boolean, code As String = "", cmmt As String = ""
        ' An error record reads back as not OK with its code and comment, a call with no arguments
        ' records OK, and Clear_ makes the next read return False.
        Assert.True(END_csv_(eEND_CSV.nERR, "201", "EEPROM.bin was not found!!"))
        Assert.True(readEND_csv_(ok, code, cmmt))
        Assert.False(ok)
        Assert.Equal({"201", "EEPROM.bin was not found!!"}, {code, cmmt})
        Assert.True(END_csv_())
        Assert.True(readEND_csv_(ok, code, cmmt))
        Assert.True(ok)
        Assert.True(END_csv_(Clear_:=True))
        Assert.False(readEND_csv_(ok, code, cmmt))
    End Sub

    <Fact>
    Public Sub Hours_SentAsSecondsAndReadRoundedToHours()
        StartProjector()
        Dim f = OpenMain()
        Assert.True(f.cmdHOUR_DIFFUSER(True, 100))
        Assert.Equal("360000", State("hour0E"))
        Assert.True(f.cmdSET_HOUR_PJ(formMain.eHOUR_MODE.nFILTER, 70000))
        Assert.Equal("252000000", State("hour03"))
        Dim h As Long
        ' Pairs of seconds and expected hours: 5400 s = 1.5 h rounds up to 2, and 5399 s rounds
        ' down to 1.
        For Each c In {New Long() {5400, 2}, New Long() {5399, 1}}
            Dim b = BitConverter.GetBytes(CInt(c(0)))
            SendFrame(3, &H8B, 0, 0, 5, &HF, b(0), b(1), b(2), b(3))
            Assert.True(f.cmdHOUR_PHOSPHER(False, h))
            Assert.Equal(c(1), h)
        Next
    End Sub
End Class
