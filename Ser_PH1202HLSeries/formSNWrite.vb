''' <summary>
''' Collects a serial number from txtSerial when Enter is pressed, asks the user to confirm it,
''' writes it through formMain.cmdSERIAL_NUMBER_SET and closes. Shown clears the field and sets the
''' status to idle, the key handler records nOK or nERROR, and FormClosed turns that status into the
''' DialogResult. Only a failed write gives Abort, so closing before any write leaves nIDLE and
''' returns OK. Asterisks are dropped and only the last space-separated token is written: "*SN
''' 1234*" becomes "SN 1234" and writes "1234". After Trim, that token is empty only when nothing
''' remains, as with input "**".
''' </summary>
Public Class formSNWrite

    Public Enum eLocalStatus
        nNONE
        nERROR
        nIDLE
        nCHANGE
        nOK
    End Enum

    Dim pLocalStatus As eLocalStatus

    Private Sub formSNWrite_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If pLocalStatus = eLocalStatus.nERROR Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub formSNWrite_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        lbWrite.Visible = False
        txtSerial.Text = ""
        pLocalStatus = eLocalStatus.nIDLE
    End Sub

    Private Sub txtSerial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSerial.KeyDown

        Dim sArray() As String
        Dim sWriteData As String

        If e.KeyCode = Keys.Enter Then

            If txtSerial.Text = "" Then Exit Sub

            sWriteData = txtSerial.Text
            sWriteData = sWriteData.Replace("*", "").Trim
            sArray = (sWriteData).Split(" ")

            If sArray(UBound(sArray)) = "" Then
                MsgBox("Input data format error!!", MsgBoxStyle.Critical)
                txtSerial.Text = ""
                Exit Sub
            End If

            If sArray(UBound(sArray)).Length > 16 Then
                MsgBox("Input data format error!!", MsgBoxStyle.Critical)
                txtSerial.Text = ""
                Exit Sub
            End If

            If MsgBox("Write Data = " & sArray(UBound(sArray)) & vbCrLf & "Continue ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) = MsgBoxResult.No Then
                txtSerial.Text = ""
                Exit Sub
            End If

            lbWrite.Visible = True
            If formMain.cmdSERIAL_NUMBER_SET(sArray(UBound(sArray))) = False Then
                pLocalStatus = eLocalStatus.nERROR
            Else
                pLocalStatus = eLocalStatus.nOK
            End If


            Me.Close()
        End If
    End Sub

End Class
