' Opens, writes to, reads from and closes one projector link, which is either a TCP connection or
' a serial port. The dc_ flag picks the link on every call: True for TCP, False for serial.
' ComOpen_PJ must run before the others. The TCP client and stream it creates stay in module
' fields until ComClose_PJ, while serial calls all use one SerialPort. sendCmd_PJ is the usual
' entry: it builds the bytes, sends them through SendCommand_PJ, reads the reply through
' GetResponce_PJ and checks it. Every failure returns False and leaves a code and message in
' pErrorCode and pErrorCmmt.
Imports System.Net.Sockets
Imports System.IO.Ports

Module MDL_COMM
    Private objSck As TcpClient
    Private objStm As NetworkStream
    Public pIPAddress As String
    Public pLan_Port As Integer

    ''' <summary>
    ''' Taken from formMain when the module is first used, so every serial call here works on that
    ''' form's SerialPort1 component.
    ''' </summary>
    Private PJ_Serial As SerialPort = formMain.SerialPort1

    Public pPJ_Port As String
    Public pPJ_Baud As String

    ''' <summary>
    ''' Seconds passed as tout by sendCmd_PJ. Serial waits use it as is, while TCP turns it into a
    ''' 10000 ms write timeout and a 10 s read wait.
    ''' </summary>
    Public Const fTimeOut As Integer = 5

    Function ComOpen_PJ(ByVal dc_ As Boolean) As Boolean
        Try
            If dc_ = True Then
                objSck = New TcpClient
                objSck.Connect(pIPAddress, pLan_Port)
                objStm = objSck.GetStream()
            Else

                ' A port's name cannot be changed while it is open, so an open port is closed
                ' before the new settings are applied.
                If PJ_Serial.IsOpen Then
                    PJ_Serial.Close()
                End If

                ' pPJ_Baud is a string converted implicitly; a non-numeric value throws and ends
                ' in error code 100.
                PJ_Serial.BaudRate = pPJ_Baud
                PJ_Serial.Parity = Parity.None
                PJ_Serial.DataBits = 8
                PJ_Serial.StopBits = StopBits.One

                PJ_Serial.PortName = pPJ_Port
                PJ_Serial.Open()
            End If
            Return True
        Catch ex As Exception
            pErrorCode = "100"
            pErrorCmmt = "Comm/Socket Open Error!!"
            Return False

        End Try
    End Function
    Sub ComClose_PJ(ByVal dc_ As Boolean)
        If dc_ = True Then
            Try
                ' Errors are ignored here, including closing when no connection was ever opened. A
                ' failed connect leaves no stream, and its client is still closed.
                If objStm IsNot Nothing Then objStm.Close()
                objSck.Close()
            Catch ex As Exception
            End Try
        Else

            If PJ_Serial.IsOpen Then
                PJ_Serial.Close()
            End If
        End If
    End Sub
    Function SendCommand_PJ(ByRef buf() As Byte, ByRef tout As Single, ByVal dc_ As Boolean) As Boolean
        Try
            If dc_ = True Then

                objStm.WriteTimeout = tout * 2000
                objStm.Write(buf, 0, buf.Length)
            Else
                Dim waitST As Single
                Dim iCount As Integer


                ' Bytes already waiting, such as the rest of an earlier short reply, are read and
                ' discarded so they cannot be taken for the answer to this command.
                iCount = PJ_Serial.BytesToRead
                If iCount > 0 Then
                    Dim RcvBuf(iCount) As Byte
                    PJ_Serial.Read(RcvBuf, 0, iCount)
                End If


                waitST = DateAndTime.Timer

                PJ_Serial.Write(buf, 0, buf.Length)

                ' Polls until the driver has passed every queued byte out, and
                ' Application.DoEvents keeps the window responsive meanwhile.
                Do

                    ' DateAndTime.Timer counts seconds since midnight and falls back to zero then.
                    ' Resetting the start restarts the wait instead of leaving it unable to time
                    ' out.
                    If DateAndTime.Timer < waitST Then
                        waitST = DateAndTime.Timer
                    ElseIf DateAndTime.Timer > waitST + tout Then
                        pErrorCode = "101"
                        pErrorCmmt = "Send TimeOut!!"
                        Return False
                    End If

                    Application.DoEvents()

                Loop Until PJ_Serial.BytesToWrite = 0
            End If
            Return True
        Catch ex As Exception
            pErrorCode = "104"
            pErrorCmmt = "SendCommand_PJ Exception:" & ex.Message
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Waits until at least ilen bytes are available and reads exactly ilen of them into Rcvbuf.
    ''' Over TCP the wait lasts tout * 2 seconds, over serial tout seconds.
    ''' </summary>
    Function GetResponce_PJ(ByRef ilen As Short, ByRef tout As Single, ByRef Rcvbuf() As Byte, ByVal dc_ As Boolean) As Boolean
        Try
            If dc_ = True Then
                Dim current As DateTime
                Dim span As TimeSpan
                current = DateTime.Now

                Do
                    If objSck.Available >= ilen Then
                        objStm.Read(Rcvbuf, 0, ilen)
                        Return True
                    End If

                    Application.DoEvents()
                    span = DateTime.Now.Subtract(current)

                Loop Until span.TotalSeconds >= tout * 2
                ' On timeout, nothing received gives 102 and a short reply gives 103; the partial
                ' bytes are read out so they do not stay in the stream.
                If objSck.Available = 0 Then
                    pErrorCode = "102"
                    pErrorCmmt = "No Response!!"
                Else
                    objStm.Read(Rcvbuf, 0, objSck.Available)
                    pErrorCode = "103"
                    pErrorCmmt = "Receive TimeOut"
                End If

                Return False
            Else


                Dim waitST As Single
                Dim iCount As Short

                waitST = DateAndTime.Timer

                Do

                    If DateAndTime.Timer < waitST Then
                        waitST = DateAndTime.Timer
                    ElseIf DateAndTime.Timer > waitST + tout Then


                        ' A serial timeout gives 102 when nothing arrived and 103 when fewer than
                        ' ilen bytes did. Those bytes stay in the port until the next
                        ' SendCommand_PJ discards them.
                        iCount = CType(PJ_Serial.BytesToRead, Short)

                        If iCount = 0 Then
                            pErrorCode = "102"
                            pErrorCmmt = "No Response!!"
                            Return False
                        End If
                        pErrorCode = "103"
                        pErrorCmmt = "Receive TimeOut"

                        Return False
                    End If

                    Application.DoEvents()
                Loop Until PJ_Serial.BytesToRead >= ilen

                ' ReDim sets the upper bound, so the buffer gets ilen + 1 elements and only the
                ' first ilen are filled. Through ByRef this also lengthens sendCmd_PJ's sendData
                ' by one.
                ReDim Rcvbuf(ilen)
                PJ_Serial.Read(Rcvbuf, 0, ilen)
            End If
            Return True
        Catch ex As Exception
            pErrorCode = "105"
            pErrorCmmt = "GetResponce_PJ Exception:" & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' cmd_ is a space-separated list of hex bytes whose last token may be CKS. ack_ is the
    ''' expected reply in the same form, where XX matches any byte. On success ret_, if given,
    ''' receives the reply bytes.
    ''' </summary>
    Function sendCmd_PJ(ByVal dc_ As Boolean, ByVal cmd_ As String, ByVal ack_ As String, Optional ByRef ret_() As Byte = Nothing) As Boolean
        Try
            Dim sCheckSum As Double = 0
            Dim sendData() As Byte
            Dim cmdAry As String()
            cmdAry = cmd_.Split(" ")
            ReDim sendData(cmdAry.Length - 1)
            ' Every token but the last is parsed and summed; the last is handled below because it
            ' may be the checksum placeholder.
            For j = 0 To cmdAry.Length - 2
                sendData(j) = CByte("&H" & cmdAry(j))
                sCheckSum = sCheckSum + sendData(j)
            Next

            If cmdAry(cmdAry.Length - 1).ToUpper = "CKS" Then
                ' The checksum is the byte sum modulo 256 as two hex digits. For 02 10 CKS the sum
                ' is 0x12, so the bytes sent are 02 10 12.
                cmdAry(cmdAry.Length - 1) = CByte(sCheckSum Mod 256).ToString("X02")
            End If
            sendData(cmdAry.Length - 1) = CByte("&H" & cmdAry(cmdAry.Length - 1))

            If SendCommand_PJ(sendData, fTimeOut, dc_) = False Then Return False
            Dim ackAry As String()
            ackAry = ack_.Split(" ")
            ' The send buffer is reused as the receive buffer, and the number of ack tokens sets
            ' how many bytes are awaited.
            ReDim sendData(ackAry.Length - 1)

            If GetResponce_PJ(sendData.Length, fTimeOut, sendData, dc_) = False Then Return False
            ' Example: ack 06 XX needs a two-byte reply whose first byte is 06; the second byte is
            ' not checked.
            For j = 0 To ackAry.Length - 1
                If ackAry(j).ToUpper = "XX" Then
                ElseIf sendData(j) <> CByte("&H" & ackAry(j)) Then
                    pErrorCode = "108"
                    pErrorCmmt = "Ack Data is incorrect!!"
                    Return False
                End If
            Next
            If ret_ IsNot Nothing Then
                ReDim ret_(sendData.Length - 1)
                ret_ = sendData
            End If

            Return True
        Catch ex As Exception
            pErrorCode = "112"
            pErrorCmmt = "sendCmd_PJ Except.:" & ex.Message
            Return False
        End Try
    End Function

End Module
