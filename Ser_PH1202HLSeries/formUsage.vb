' Shows a device's usage-hour counters and lets the user edit, write and restore them through
' formMain commands. Read fills both the working array pUsage and the baseline pUsage_ORG. The
' scroll bar edits the counter of the checked radio button, whose Tag holds its eHOUR_MODE index.
' Set writes that one counter, pauses, reads it back and compares. Reset writes every baseline
' except the panel back and verifies them. formUpdate records pLocalStatus, which drives the
' labels and buttons and, on close, the dialog result.
Imports Ser_PH1202HLSeries.formMain

Public Class formUsage

    ''' <summary>
    ''' Screen state kept in pLocalStatus; only formUpdate assigns it, and FormClosed turns nERROR
    ''' into Abort.
    ''' </summary>
    Public Enum eLocalStatus

        nNONE = 0
        nERROR = 1
        nIDLE = 2
        nCHANGE = 3
        nOK = 4

    End Enum

    Dim pLocalStatus As eLocalStatus
    ''' <summary>
    ''' Both arrays are indexed by eHOUR_MODE: pUsage holds edited values and pUsage_ORG the last
    ''' values read, which stay -1 until a read succeeds.
    ''' </summary>
    Dim pUsage(eHOUR_MODE.nMAX_NUM_ - 1) As Long
    Dim pUsage_ORG(eHOUR_MODE.nMAX_NUM_ - 1) As Long
    Dim pCurMode As formMain.eHOUR_MODE
    Dim pLABEL(eHOUR_MODE.nMAX_NUM_ - 1) As Label
    ''' <summary>
    ''' Set only by a successful read; it gates btRESET, so Reset cannot write the -1 placeholders
    ''' of pUsage_ORG.
    ''' </summary>
    Dim pREAD_f As Boolean

    ''' <summary>
    ''' The status left by the last formUpdate decides the result, so an error on the final action
    ''' gives Abort even if earlier steps succeeded.
    ''' </summary>
    Private Sub formUsage_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If pLocalStatus = eLocalStatus.nERROR Then

            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else

            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub formUsage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These mappings let the handlers index pLABEL and pUsage straight from a radio's Tag; the
        ' nLAMP slot uses the LASER label and radio.
        pLABEL(eHOUR_MODE.nDIFFUSER) = lbDIFFUSER
        pLABEL(eHOUR_MODE.nFILTER) = lbFILTER
        pLABEL(eHOUR_MODE.nLAMP) = lbLASER
        pLABEL(eHOUR_MODE.nPANEL) = lbPANEL
        pLABEL(eHOUR_MODE.nPHOSPHER) = lbPHOSPHER
        pLABEL(eHOUR_MODE.nPJ) = lbPJ

        rbDIFFUSER.Tag = eHOUR_MODE.nDIFFUSER
        rbFILTER.Tag = eHOUR_MODE.nFILTER
        rbLASER.Tag = eHOUR_MODE.nLAMP
        rbPANEL.Tag = eHOUR_MODE.nPANEL
        rbPHOSPHER.Tag = eHOUR_MODE.nPHOSPHER
        rbPJ.Tag = eHOUR_MODE.nPJ
    End Sub

    Private Sub formUsage_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        pREAD_f = False
        ' Labels are blanked and buttons disabled before the arrays are reset, and each showing
        ' starts again from zeros.
        formUpdate(eLocalStatus.nNONE)

        Dim ii As Integer

        For ii = 0 To pUsage.Length - 1
            pUsage(ii) = 0
            pUsage_ORG(ii) = -1
        Next
        ' If rbLASER was not already checked, its CheckedChanged moves the bar to 0, which can
        ' raise ValueChanged and set nCHANGE; the nIDLE below overrides that.
        rbLASER.Checked = True

        ' Set explicitly because CheckedChanged does not fire when rbLASER is already checked.
        pCurMode = eHOUR_MODE.nLAMP

        formUpdate(eLocalStatus.nIDLE)

    End Sub

    Private Sub formUpdate(ByVal mode_ As eLocalStatus)

        pLocalStatus = mode_

        ' In nCHANGE the labels and status text are left as they are. In nERROR only the status
        ' shows pErrorCode and pErrorCmmt, and the buttons keep their previous state.
        Select Case pLocalStatus

            Case eLocalStatus.nNONE
                Dim ii As Integer
                For ii = 0 To eHOUR_MODE.nMAX_NUM_ - 1
                    pLABEL(ii).Text = ""
                Next

                btSET.Enabled = False
                btRESET.Enabled = False
                lbSTATUS.Text = ""
                lbINFO.Text = ""

            Case eLocalStatus.nIDLE

                Dim ii As Integer

                For ii = 0 To eHOUR_MODE.nMAX_NUM_ - 1
                    pLABEL(ii).Text = pUsage(ii).ToString
                Next

                btSET.Enabled = True
                btRESET.Enabled = pREAD_f
                lbSTATUS.Text = ""
                lbINFO.Text = ""

            Case eLocalStatus.nCHANGE

                lbINFO.Text = ""
                btSET.Enabled = True
                btRESET.Enabled = pREAD_f

            Case eLocalStatus.nERROR

                lbSTATUS.Text = "ERR:" & pErrorCode & "/" & pErrorCmmt

        End Select

    End Sub


    Private Sub rbMAIN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPJ.CheckedChanged, rbPHOSPHER.CheckedChanged, rbPANEL.CheckedChanged, rbLASER.CheckedChanged, rbFILTER.CheckedChanged, rbDIFFUSER.CheckedChanged

        Dim cur_rb As RadioButton = CType(sender, RadioButton)

        If cur_rb.Checked Then

            ' Tag is an Object converted implicitly to the enum. Setting the bar raises
            ' ValueChanged only when the value differs, and a value outside the bar's
            ' Minimum..Maximum makes ScrollBar.Value throw.
            pCurMode = cur_rb.Tag
            sbMAIN.Value = pUsage(pCurMode)

        End If

    End Sub

    Private Sub sbMAIN_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbMAIN.ValueChanged

        ' Any bar move, including those made by code, copies into the current counter and marks
        ' the form as changed.
        pUsage(pCurMode) = sbMAIN.Value
        pLABEL(pCurMode).Text = pUsage(pCurMode).ToString

        formUpdate(eLocalStatus.nCHANGE)

    End Sub

    Private Sub btREAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btREAD.Click

        ' The user is asked to confirm only while edits are pending; answering No leaves them
        ' untouched.
        If pLocalStatus = eLocalStatus.nCHANGE Then

            Dim res As MsgBoxResult

            res = MsgBox("Changing Data Clear Now??", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical)

            If res = MsgBoxResult.No Then

                Return

            End If
        End If

        Dim read_usage(eHOUR_MODE.nMAX_NUM_ - 1) As Long

        ' Reads go into the local read_usage, so a failure leaves pUsage and pUsage_ORG as they
        ' were. PANEL is never read, so its slot ends as 0.
        If formMain.cmdGET_HOUR_PJ(read_usage(eHOUR_MODE.nLAMP), read_usage(eHOUR_MODE.nFILTER), read_usage(eHOUR_MODE.nPJ)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdHOUR_DIFFUSER(False, read_usage(eHOUR_MODE.nDIFFUSER)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return
        End If

        If formMain.cmdHOUR_PHOSPHER(False, read_usage(eHOUR_MODE.nPHOSPHER)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        Dim ii As Integer

        For ii = 0 To read_usage.Length - 1

            ' Both arrays take the read values, so this read becomes the baseline that Reset
            ' restores.
            pUsage_ORG(ii) = read_usage(ii)
            pUsage(ii) = read_usage(ii)

        Next

        pREAD_f = True

        ' The bar moves before nIDLE, as its change event sets nCHANGE.
        sbMAIN.Value = pUsage(pCurMode)

        formUpdate(eLocalStatus.nIDLE)

        ' Written after formUpdate, because nIDLE clears lbSTATUS.
        lbSTATUS.Text = "COMPLETE!!"

    End Sub

    Private Sub btSET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSET.Click

        ' Only the slot for pCurMode is compared afterwards. For example, LAMP set to 1200 and
        ' read back as 1200 gives VERIFY OK; read back as 1150 gives error 015.
        Dim read_usage(eHOUR_MODE.nMAX_NUM_ - 1) As Long

        Select Case pCurMode

            Case eHOUR_MODE.nLAMP, eHOUR_MODE.nFILTER, eHOUR_MODE.nPJ

                If formMain.cmdSET_HOUR_PJ(pCurMode, pUsage(pCurMode)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return

                End If

                ' The read-back follows a waitloop(1) pause after the write.
                waitloop(1)

                If formMain.cmdGET_HOUR_PJ(read_usage(eHOUR_MODE.nLAMP), read_usage(eHOUR_MODE.nFILTER), read_usage(eHOUR_MODE.nPJ)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return

                End If

            Case eHOUR_MODE.nPHOSPHER

                If formMain.cmdHOUR_PHOSPHER(True, pUsage(eHOUR_MODE.nPHOSPHER)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return
                End If

                waitloop(1)

                If formMain.cmdHOUR_PHOSPHER(False, read_usage(eHOUR_MODE.nPHOSPHER)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return
                End If

            Case eHOUR_MODE.nDIFFUSER

                If formMain.cmdHOUR_DIFFUSER(True, pUsage(eHOUR_MODE.nDIFFUSER)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return
                End If

                waitloop(1)
                If formMain.cmdHOUR_DIFFUSER(False, read_usage(eHOUR_MODE.nDIFFUSER)) = False Then

                    formUpdate(eLocalStatus.nERROR)
                    Return
                End If

            ' There is no write command for the panel here, so Set does nothing for it.
            Case eHOUR_MODE.nPANEL
                Return

            Case Else
                Return

        End Select

        If pUsage(pCurMode) <> read_usage(pCurMode) Then

            pErrorCode = "015"
            pErrorCmmt = "Verify Error!!"
            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        ' The state stays nCHANGE, so Read and Reset still ask for confirmation. pUsage_ORG is not
        ' updated, so Reset restores the values from before this write.
        formUpdate(eLocalStatus.nCHANGE)
        lbSTATUS.Text = "VERIFY OK!!"

        MsgBox("Please power on for usage data update!!", MsgBoxStyle.Information)


    End Sub

    Private Sub btRESET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRESET.Click

        If pLocalStatus = eLocalStatus.nCHANGE Then

            Dim res As MsgBoxResult

            res = MsgBox("Changing Data Clear Now??", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical)

            If res = MsgBoxResult.No Then

                Return

            End If
        End If

        Dim ii As Integer

        For ii = 0 To pUsage.Length - 1

            ' pUsage is restored before any write, so a failure part-way leaves the screen values
            ' restored while the device holds only some of them.
            pUsage(ii) = pUsage_ORG(ii)

        Next


        If formMain.cmdSET_HOUR_PJ(eHOUR_MODE.nLAMP, pUsage(eHOUR_MODE.nLAMP)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdSET_HOUR_PJ(eHOUR_MODE.nPJ, pUsage(eHOUR_MODE.nPJ)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdSET_HOUR_PJ(eHOUR_MODE.nFILTER, pUsage(eHOUR_MODE.nFILTER)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdHOUR_DIFFUSER(True, (pUsage(eHOUR_MODE.nDIFFUSER))) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return
        End If

        If formMain.cmdHOUR_PHOSPHER(True, (pUsage(eHOUR_MODE.nPHOSPHER))) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        ' One pause covers all five writes before they are read back.
        waitloop(1)

        Dim read_usage(eHOUR_MODE.nMAX_NUM_ - 1) As Long

        If formMain.cmdGET_HOUR_PJ(read_usage(eHOUR_MODE.nLAMP), read_usage(eHOUR_MODE.nFILTER), read_usage(eHOUR_MODE.nPJ)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdHOUR_DIFFUSER(False, read_usage(eHOUR_MODE.nDIFFUSER)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        If formMain.cmdHOUR_PHOSPHER(False, read_usage(eHOUR_MODE.nPHOSPHER)) = False Then

            formUpdate(eLocalStatus.nERROR)
            Return

        End If

        ' The panel is neither written nor read, so its slot in read_usage stays 0 and is left out
        ' of the check.
        For ii = 0 To read_usage.Length - 1

            ' The panel is skipped here. For example, a baseline panel value of 0 would compare
            ' equal anyway, but any other value would fail against the unread 0.
            If ii <> eHOUR_MODE.nPANEL Then

                If pUsage(ii) <> read_usage(ii) Then

                    ' Code 014 marks a Reset verify failure, while Set uses 015.
                    pErrorCode = "014"
                    pErrorCmmt = "Verify Error!!"
                    formUpdate(eLocalStatus.nERROR)

                    Return

                End If
            End If

        Next


        ' As in Read, the bar is moved before nIDLE so its ValueChanged cannot leave the state at
        ' nCHANGE.
        sbMAIN.Value = pUsage(pCurMode)

        formUpdate(eLocalStatus.nIDLE)

        lbSTATUS.Text = "COMPLETE!!"


    End Sub

    Private Sub btEXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEXIT.Click

        ' Closing raises FormClosed, which sets DialogResult from the current status.
        Me.Close()

    End Sub
End Class
