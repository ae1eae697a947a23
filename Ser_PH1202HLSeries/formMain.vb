''' <summary>
''' Runs a service workflow for a projector connected over a serial port or, when started with a /DC
''' command-line switch, over LAN. The workflow detects the model, runs an external light-source
''' calibration tool, saves and restores usage hours, color data and lens-home data, and reads or
''' writes a 128-byte driver memory image. Most button handlers follow the same pattern: confirm
''' with the operator, poll the projector state with chkPJStatus, switch the form to nRUN through
''' formUpdate, call cmd* helpers, and finish with nOK or nERROR. Each cmd* helper opens the
''' connection, sends a frame written as space-separated hex tokens, and closes the connection in a
''' Finally block. Failures set the shared pErrorCode and pErrorCmmt before formUpdate(nERROR) shows
''' them. The fields pMainStatus, pCinemaMode, pLowPowerMode and pModel carry state between
''' handlers.
''' </summary>
Public Class formMain
    ''' <summary>
    ''' formUpdate switches on these values. nCANCEL is transient: after showing the canceled
    ''' message, formUpdate stores nRUN_WAIT, so pMainStatus never stays at nCANCEL.
    ''' </summary>
    Public Enum eMainStatus
        nNONE = 0
        nERROR
        nSTART
        nIDLE
        nRUN_WAIT
        nRUN
        nOK
        nCANCEL
    End Enum
    ''' <summary>
    ''' The values double as indices into the six-slot usage array and the comma-separated USAGE ini
    ''' line. cmdSET_HOUR_PJ also sends the numeric value as a sub-code byte. Reordering members
    ''' therefore changes both the file layout and the bytes sent. nMAX_NUM_ is the slot count, 6.
    ''' </summary>
    Public Enum eHOUR_MODE
        nPHOSPHER = 0
        nDIFFUSER
        nLAMP
        nFILTER
        nPANEL
        nPJ
        nMAX_NUM_
    End Enum
    ''' <summary>
    ''' These values are compared against the status byte that cmdPJ_INFO_REQ extracts. A byte can
    ''' never equal -1, so passing nNONE as the second state to chkPJStatus means that only the
    ''' first state is accepted.
    ''' </summary>
    Public Enum ePJ_INFO_REQ
        nNONE = -1
        nIDLE = 0
        nPOWER_ON = 3
        nPOWER_ON2 = 4
        nCOOLING = 5
        nIDLE_wERR = 6
        nPWOER_SAVE = 15
    End Enum
    ''' <summary>
    ''' In cmdLV_TESTPAT_MODE(eTestPatMode), only the four colors map to a frame. nOff falls to Case
    ''' Else and returns False without sending anything.
    ''' </summary>
    Public Enum eTestPatMode
        nOff = 0
        nGreen = &H20
        nRed = &H21
        nBlue = &H22
        nWhite = &H23
    End Enum

    ''' <summary>
    ''' initDatafromFile reads this settings file from the application directory at start-up, and
    ''' initDatatoFile writes it back when the operator changes the connection.
    ''' </summary>
    Private Const MyIniFile = "Ser_PH1202HLSeries.ini"
    ''' <summary>
    ''' These defaults are used when the matching key is missing from the settings file. The LAN
    ''' port text passes through Val before it is stored.
    ''' </summary>
    Private Const fDefPort = "COM1"
    Private Const fDefBaud = "38400"
    Private Const fDefIP = "192.168.10.10"
    Private Const fDefLanPort = "43728"

    ''' <summary>
    ''' These relative paths are resolved through ChangePath in formMain_Shown before use. pEND_CSV
    ''' is the result file that execLD_CALIB deletes before each tool run and reads afterwards.
    ''' </summary>
    Private Const fFileEndCsv = ".\Result\End.csv"              'FIL004 2012/08/08
    Private Const fFileLdCalib = ".\Bin\LD_CALIB.exe"           'FIL004 2012/08/08
    ''' <summary>
    ''' execLD_CALIB uses this calibrator path instead of the main one when pLowPowerMode is set.
    ''' </summary>
    Private Const fFileLdCalib_NC1101 = ".\Bin\NC1101L-A\LD_CALIB.exe"           'FIL004 2012/08/08
    ''' <summary>
    ''' The MODEL and DATE tokens in these templates are replaced with pModel and a yyyyMMdd_HHmmss
    ''' timestamp when a log or backup is saved.
    ''' </summary>
    Private Const fFileLog = ".\File\MODEL_DATE.ini"
    Private Const fFileBackup = ".\File\MEMORY_MODEL_DATE.bin"
    ''' <summary>
    ''' These are the poll counts chkPJStatus uses when asked to wait: 60 in serial mode and 300 in
    ''' cinema mode. The countdown runs from the count down to 0, so it makes 61 or 301 polls, each
    ''' followed by a one-second wait.
    ''' </summary>
    Private Const fPowerWait = 60                               'PWON001 2014/05/27
    Private Const fPowerWait_DC = 300
    Private Const fEEPROM_ROWS = 8
    ''' <summary>
    ''' Aging time in minutes. btLS_ADJUST_Click counts from 15 * 60 = 900 down to 0.
    ''' </summary>
    Private Const LDAdj_Aging = 15

    ''' <summary>
    ''' Only formUpdate assigns this field. Handlers read it after chkPJStatus returns False to tell
    ''' a communication failure (nERROR) from a projector that is simply in the wrong state.
    ''' FormClosing also reads it.
    ''' </summary>
    Private pMainStatus As eMainStatus
    ''' <summary>
    ''' These prefix lists come from the MODEL and MODEL_DC ini sections. btSTART matches the
    ''' reported model name against them.
    ''' </summary>
    Private pModelList() As String
    Private pModelList_DC() As String
    Private pModel As String
    Private pLD_CALIB As String
    Private pLD_CALIB_LOW As String
    ''' <summary>
    ''' getLD_DCGain fills this value, and btLS_ADJUST_Click passes it to the calibrator as the /CA=
    ''' argument in cinema mode.
    ''' </summary>
    Private pLD_CALIB_DCGain As Single
    Private pLOGFile As String
    Private pBackUpFile As String
    ''' <summary>
    ''' Set once from the command line in formMain_Shown. It selects the LAN labels, the frame
    ''' variants passed as dc_, the poll limit and the calibrator options.
    ''' </summary>
    Private pCinemaMode As Boolean
    ''' <summary>
    ''' btEXIT_Click sets this flag while the button reads CANCEL. The aging loop in
    ''' btLS_ADJUST_Click checks it after every one-second wait.
    ''' </summary>
    Private pAgingCancel As Boolean                             '2014/05/20
    ''' <summary>
    ''' btSTART sets this flag for one specific model name. It selects the alternate calibrator and
    ''' the expected header bytes checked in btEP_WRITE_Click.
    ''' </summary>
    Private pLowPowerMode As Boolean
    ''' <summary>
    ''' The form starts in nNONE. The combo-box change and key handlers return early in that state,
    ''' so filling the boxes below does not write settings back to the ini.
    ''' </summary>
    Private Sub formMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        formUpdate(eMainStatus.nNONE)
        pModel = ""
        pIPAddress = ""
        pLowPowerMode = False
        pCinemaMode = False
        Dim aCommandLine As String
        ' The command line is upper-cased first. A "/DC" prefix turns on cinema mode, and "/DC="
        ' also supplies the address. This must happen before initDatafromFile, which reads the LAN
        ' key only when pIPAddress is still empty.
        aCommandLine = Command.ToUpper
        If aCommandLine.StartsWith("/DC") Then
            pCinemaMode = True
        End If
        If aCommandLine.StartsWith("/DC=") Then
            pIPAddress = aCommandLine.Replace("/DC=", "").Trim
        End If

        ' If the settings or model lists cannot be read, the form stops in nERROR with code 005
        ' and the connection boxes are never filled.
        If Not initDatafromFile() Then
            pErrorCode = "005"
            pErrorCmmt = "File reading was failure!!"
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
        pEND_CSV = ChangePath(fFileEndCsv)        'FIL004 2012/08/08
        pLD_CALIB = ChangePath(fFileLdCalib)      'FIL004 2012/08/08
        pLD_CALIB_LOW = ChangePath(fFileLdCalib_NC1101)      'FIL004 2012/08/08
        pLOGFile = ChangePath(fFileLog)           'FIL004 2012/08/08
        pBackUpFile = ChangePath(fFileBackup)     'FIL004 2012/08/08
        ' Cinema mode reuses the port and baud boxes for the address and the LAN port. The Simple
        ' style makes them free-text fields, which the KeyDown handlers commit when Enter is
        ' pressed.
        If pCinemaMode Then
            Me.Text = "NC1201L-A Service Ver." & My.Application.Info.Version.ToString
            gbCOMM.Text = "LAN PORT"
            lbPORT.Text = "IP ADDRESS"
            lbBAUD.Text = "PORT"
            cmbPORT.DropDownStyle = ComboBoxStyle.Simple
            cmbPORT.Text = pIPAddress
            cmbBAUD.DropDownStyle = ComboBoxStyle.Simple
            cmbBAUD.Text = pLan_Port.ToString
        Else
            Me.Text = "PH1202HL Service Ver." & My.Application.Info.Version.ToString
            gbCOMM.Text = "COMM. PORT"
            lbPORT.Text = "PORT"
            lbBAUD.Text = "BAUDRATE"
            Dim aCommList() As String
            ' An empty first entry from getCOMMLIST means no serial port was found. The form then
            ' stops in nERROR with code 012.
            aCommList = getCOMMLIST()
            If aCommList(0) = "" Then
                pErrorCode = "012"
                pErrorCmmt = "Port was not detected!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            cmbPORT.DropDownStyle = ComboBoxStyle.DropDown
            cmbPORT.Items.Clear()
            cmbPORT.Items.AddRange(aCommList)
            cmbPORT.Text = pPJ_Port
            cmbBAUD.DropDownStyle = ComboBoxStyle.DropDown
            cmbBAUD.Text = pPJ_Baud
        End If

        ' Entering nIDLE enables START and the connection boxes, and clears pModel.
        formUpdate(eMainStatus.nIDLE)
    End Sub

    Private Sub formMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while a sequence is in nSTART or nRUN. In every other state the
        ' projector connection is closed before the form goes away.
        If pMainStatus = eMainStatus.nRUN Or pMainStatus = eMainStatus.nSTART Then e.Cancel = True : Exit Sub
        ComClose_PJ(pCinemaMode)
    End Sub

    ''' <summary>
    ''' formUpdate is the single place that changes pMainStatus and sets the enabled state of the
    ''' controls. gbFMT is enabled in cinema mode and gbMAIN otherwise. Error text comes from the
    ''' shared pErrorCode and pErrorCmmt.
    ''' </summary>
    Private Sub formUpdate(ByVal mode_ As eMainStatus)
        ' This Static value survives between calls. It is stamped when nRUN is entered and read by
        ' nCANCEL and nOK to show the elapsed time. For example, 12.34 seconds after nRUN, nOK
        ' shows "COMPLETE!! (12.3sec)".
        Static aWorkStartTime As Date
        pMainStatus = mode_
        btEXIT.Text = "EXIT"
        Select Case pMainStatus
            Case eMainStatus.nNONE
                lbMODEL.Text = ""
                lbINFO.Text = ""                        'INF003 2014/05/22
                lbSTATUS.Text = ""                 '< 2011/04/11
                gbLS.Enabled = False
                gbFMT.Enabled = False
                gbMAIN.Enabled = False
                cmbBAUD.Enabled = False
                cmbPORT.Enabled = False
            Case eMainStatus.nIDLE
                ' nIDLE clears pModel, so the next START must detect the model again before a
                ' model-dependent step uses it.
                pModel = ""
                lbINFO.Text = "START Button Click!!"    'INF003 2014/05/22
                lbSTATUS.Text = ""                      'INF003 2014/05/22
                lbMODEL.Text = ""
                btSTART.Enabled = True
                btEXIT.Enabled = True
                btEXIT.Text = "EXIT"
                gbLS.Enabled = False
                gbFMT.Enabled = False
                gbMAIN.Enabled = False
                lbCOLOR.BackColor = Color.White
                lbLENS_CENTER.BackColor = Color.White
                lbUSAGE.BackColor = Color.White
                cmbBAUD.Enabled = True
                cmbPORT.Enabled = True
            Case eMainStatus.nSTART
                btEXIT.Enabled = False
                btEXIT.Text = "EXIT"
                btSTART.Enabled = False
            Case eMainStatus.nRUN_WAIT
                lbINFO.Text = ""
                lbSTATUS.Text = "READY!!"               'INF003 2014/05/22
                btSTART.Enabled = True
                btEXIT.Enabled = True
                btEXIT.Text = "EXIT"
                gbLS.Enabled = True
                gbFMT.Enabled = pCinemaMode
                gbMAIN.Enabled = Not pCinemaMode
                lbCOLOR.BackColor = Color.White
                lbLENS_CENTER.BackColor = Color.White
                lbUSAGE.BackColor = Color.White
                cmbBAUD.Enabled = False
                cmbPORT.Enabled = False
            Case eMainStatus.nRUN
                lbINFO.Text = ""                        'INF003 2014/05/22
                lbSTATUS.Text = ""
                btSTART.Enabled = False
                btEXIT.Enabled = False
                btEXIT.Text = "EXIT"
                gbLS.Enabled = False
                gbFMT.Enabled = False
                gbMAIN.Enabled = False
                lbCOLOR.BackColor = Color.White
                lbLENS_CENTER.BackColor = Color.White
                lbUSAGE.BackColor = Color.White
                cmbBAUD.Enabled = False
                cmbPORT.Enabled = False
                aWorkStartTime = Date.Now
            Case eMainStatus.nCANCEL
                Dim aSpan As System.TimeSpan
                aSpan = Date.Now.Subtract(aWorkStartTime)
                lbINFO.Text = ""                        'INF003 2014/05/22
                lbSTATUS.Text = "CANCELED!! (" & (aSpan.TotalSeconds).ToString("0.0") & "sec)"         'INF003 2014/05/22
                btSTART.Enabled = True
                btEXIT.Enabled = True
                btEXIT.Text = "EXIT"
                gbLS.Enabled = True
                gbFMT.Enabled = pCinemaMode
                gbMAIN.Enabled = Not pCinemaMode
                lbCOLOR.BackColor = Color.White
                lbLENS_CENTER.BackColor = Color.White
                lbUSAGE.BackColor = Color.White
                cmbBAUD.Enabled = False
                cmbPORT.Enabled = False
                ' The canceled message stays on screen, but the status drops back to nRUN_WAIT so
                ' the adjustment buttons remain usable.
                pMainStatus = eMainStatus.nRUN_WAIT
            Case eMainStatus.nOK
                Dim aSpan As System.TimeSpan
                aSpan = Date.Now.Subtract(aWorkStartTime)
                lbINFO.Text = ""                        'INF003 2014/05/22
                lbSTATUS.Text = "COMPLETE!! (" & (aSpan.TotalSeconds).ToString("0.0") & "sec)"         'INF003 2014/05/22
                btSTART.Enabled = True
                btEXIT.Enabled = True
                btEXIT.Text = "EXIT"
                gbLS.Enabled = True
                gbFMT.Enabled = pCinemaMode
                gbMAIN.Enabled = Not pCinemaMode
                cmbBAUD.Enabled = False
                cmbPORT.Enabled = False
            ' Unlike nRUN_WAIT, the error state re-enables the connection boxes so the operator
            ' can change the port before pressing START again.
            Case eMainStatus.nERROR
                lbSTATUS.Text = "ERR:" & pErrorCode & "/" & pErrorCmmt
                btSTART.Enabled = True
                btEXIT.Enabled = True
                btEXIT.Text = "EXIT"
                gbLS.Enabled = True
                gbFMT.Enabled = pCinemaMode
                gbMAIN.Enabled = Not pCinemaMode
                cmbBAUD.Enabled = True
                cmbPORT.Enabled = True
        End Select

    End Sub
    Private Sub btEXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEXIT.Click
        ' btEXIT doubles as the cancel button: btLS_ADJUST_Click relabels it CANCEL during aging.
        ' A click then only raises pAgingCancel, and the aging loop ends the sequence.
        If btEXIT.Text = "CANCEL" Then          '2014/05/20
            pAgingCancel = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btUSAGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUSAGE.Click
        ' Requires idle on a single poll before opening formUsage in nRUN. Any dialog result other
        ' than OK becomes nERROR, showing whatever error code was last stored.
        If MsgBox("normal stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK STANDBY..."
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set normal stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If

        formUpdate(eMainStatus.nRUN)

        If formUsage.ShowDialog <> Windows.Forms.DialogResult.OK Then
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
        formUpdate(eMainStatus.nRUN_WAIT)
    End Sub
    Private Sub btSTART_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSTART.Click
        Try
            ' nSTART disables START and EXIT, and FormClosing refuses to close in this state,
            ' until formUpdate moves on.
            formUpdate(eMainStatus.nSTART)
            lbSTATUS.Text = ""
            lbMODEL.Text = ""
            lbINFO.Text = "CHECK STAND-BY..."
            pLowPowerMode = False

            Dim aList() As String = New String(0) {}
            ' Cinema mode reads the model straight away. Serial mode first requires idle or
            ' power-save, then sends the stand-by setting and waits up to fPowerWait polls for
            ' idle.
            If pCinemaMode Then
                aList = pModelList_DC
            Else
                aList = pModelList
                If Not chkPJStatus(ePJ_INFO_REQ.nIDLE, ePJ_INFO_REQ.nPWOER_SAVE) Then
                    If pMainStatus = eMainStatus.nERROR Then Exit Sub
                    MsgBox("Please set normal stand-by mode!!", MsgBoxStyle.Information)
                    formUpdate(eMainStatus.nIDLE)
                    Exit Sub
                End If
                If Not cmdSTANDBY_MODE_TEMP_SET() Then formUpdate(eMainStatus.nERROR) : Exit Sub
                waitloop(3)
                lbINFO.Text = "WAIT STAND-BY..."
                ' The waiting poll accepts only idle here. If it fails without a communication
                ' error, the code reports 013 as a stand-by timeout.
                If Not chkPJStatus(ePJ_INFO_REQ.nIDLE, ePJ_INFO_REQ.nNONE, True) Then
                    If pMainStatus = eMainStatus.nERROR Then Exit Sub
                    pErrorCode = "013"
                    pErrorCmmt = "Stand-by TimeOut!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
                waitloop(1)
            End If
            ' The reported name is matched by prefix against the list in order, and the first
            ' match wins. A list entry "AB" therefore claims a reported name "AB-12" even if
            ' "AB-1" appears later in the list. pModel is then replaced by the list entry itself.
            If Not cmdMODEL_NAME(pModel) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            For i = 0 To aList.Length - 1
                If pModel.StartsWith(aList(i)) Then
                    ' A match on this one name turns on pLowPowerMode. pLowPowerMode was reset to
                    ' False at the start of this handler, so a different model clears it.
                    If aList(i) = "NC1101L-A" Then pLowPowerMode = True
                    pModel = aList(i)
                    lbMODEL.Text = pModel
                    formUpdate(eMainStatus.nRUN_WAIT)
                    Exit Sub
                End If
            Next i
            ' If no list entry is a prefix of the reported name, code 011 is reported and pModel
            ' is cleared.
            pModel = ""
            pErrorCode = "011"
            pErrorCmmt = "Not target model!!"
            formUpdate(eMainStatus.nERROR)
        Finally
            ' The Finally block re-enables START on every exit path, including errors and early
            ' returns.
            btSTART.Enabled = True
        End Try

    End Sub

    Private Sub cmbPORT_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPORT.SelectedIndexChanged
        ' Ignored during start-up, while formMain_Shown fills the box in nNONE. Otherwise the new
        ' port is stored and the settings file is rewritten at once, with code 006 on failure.
        If pMainStatus = eMainStatus.nNONE Then Exit Sub
        pPJ_Port = cmbPORT.Text

        If Not initDatatoFile() Then
            pErrorCode = "006"
            pErrorCmmt = "File writing was failure!!"
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
    End Sub

    Private Sub cmbBAUD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBAUD.SelectedIndexChanged
        ' Same as the port box: the new baud text is saved immediately unless the form is still in
        ' nNONE.
        If pMainStatus = eMainStatus.nNONE Then Exit Sub
        pPJ_Baud = cmbBAUD.Text

        If Not initDatatoFile() Then
            pErrorCode = "006"
            pErrorCmmt = "File writing was failure!!"
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
    End Sub

    Private Sub cmbPORT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbPORT.KeyDown
        ' Only active in cinema mode, where this box holds the address. The static fFlg flag stops
        ' re-entry while one key press is still being handled, for example while a message box is
        ' open.
        If pMainStatus = eMainStatus.nNONE Then Exit Sub
        If Not pCinemaMode Then Exit Sub
        Static fFlg As Boolean = False
        If fFlg Then Exit Sub
        fFlg = True
        Try
            If e.KeyCode = Keys.Enter Then
                Dim aAddress As String     'INP004 2014/08/26
                aAddress = cmbPORT.Text
                Dim aCnt As Integer     'INP004 2014/08/26
                aCnt = 0                'INP004 2014/08/26
                ' Validation needs exactly three dots and digits only once the dots are removed.
                ' Four dot-separated digit groups pass. A value with two dots fails, the text
                ' reverts to pIPAddress and nothing is saved.
                For i = 1 To aAddress.Length     'INP004 2014/08/26
                    If Mid(aAddress, i, 1) = "." Then aCnt += 1      'INP004 2014/08/26
                Next i      'INP004 2014/08/26
                If aCnt <> 3 Or aAddress = "" Or Not IsNumeric(aAddress.Replace(".", "")) Then     'INF003 2014/08/29
                    MsgBox("Input data is incorrect!!", MsgBoxStyle.Critical)      'INP004 2014/08/26
                    cmbPORT.Text = pIPAddress
                    cmbPORT.BackColor = Color.White
                    Exit Sub      'INP004 2014/08/26
                End If      'INP004 2014/08/26
                pIPAddress = cmbPORT.Text
                If Not initDatatoFile() Then
                    pErrorCode = "006"
                    pErrorCmmt = "File writing was failure!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
                cmbPORT.BackColor = Color.White
            Else
                ' Any key other than Enter tints the box yellow to mark an edit that is not yet
                ' committed. Enter turns it white again after saving.
                cmbPORT.BackColor = Color.LightYellow
            End If
        Finally
            fFlg = False
        End Try
    End Sub

    Private Sub cmbBAUD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbBAUD.KeyDown
        If pMainStatus = eMainStatus.nNONE Then Exit Sub
        If Not pCinemaMode Then Exit Sub
        Static fFlg As Boolean = False
        If fFlg Then Exit Sub
        fFlg = True
        Try
            If e.KeyCode = Keys.Enter Then
                ' The LAN port text must be non-empty and numeric. Otherwise it reverts to the
                ' stored pLan_Port and nothing is written.
                If cmbBAUD.Text = "" Or Not IsNumeric(cmbBAUD.Text) Then  'INF003 2014/05/26
                    MsgBox("Input data is incorrect!!", MsgBoxStyle.Critical)  'INP004 2014/08/26
                    cmbBAUD.Text = pLan_Port.ToString
                    cmbBAUD.BackColor = Color.White
                    Exit Sub
                End If
                pLan_Port = cmbBAUD.Text
                If Not initDatatoFile() Then
                    pErrorCode = "006"
                    pErrorCmmt = "File writing was failure!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
                cmbBAUD.BackColor = Color.White
            Else
                cmbBAUD.BackColor = Color.LightYellow
            End If
        Finally
            fFlg = False
        End Try
    End Sub

    Private Sub btLS_ADJUST_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLS_ADJUST.Click
        ' In cinema mode the operator confirms the detected model first, because the gain,
        ' calibrator options and final memory copy depend on the START result.
        If pCinemaMode Then
            If MsgBox("Target model is " & pModel & ". Correct?", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                MsgBox("Please Re-Start!!" & vbCr & vbLf & "[START] Button Click.", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If
        If MsgBox(IIf(pCinemaMode, "", "normal ") & "stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK STANDBY..."
        ' A single idle poll gates the whole sequence. If the projector is merely in another
        ' state, the form returns to nIDLE, which clears pModel.
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set " & IIf(pCinemaMode, "", "normal ") & "stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If

        formUpdate(eMainStatus.nRUN)

        If pCinemaMode Then
            ' The DC gain is read before any calibrator run because the later /CA= argument embeds
            ' it. A missing or non-numeric gain stops the sequence with code 016.
            If Not getLD_DCGain() Then
                pErrorCode = "016"
                pErrorCmmt = "DC gain read error!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
        End If
        lbINFO.Text = "READ EEPROM..."
        ' Serial mode prefixes every calibrator option with "/LV", and cinema mode omits it. The
        ' EEPROM read runs while the projector is still in stand-by, before it is powered on.
        If Not execLD_CALIB(IIf(pCinemaMode, "/SR", "/LV /SR")) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        If Not cmdPOWER(True) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        lbINFO.Text = "WAIT LAMP ON..."
        Dim aMode As ePJ_INFO_REQ
        ' Cinema mode accepts only nPOWER_ON2 as lamp-on. Serial mode also accepts nPOWER_ON. The
        ' wait lasts up to fPowerWait_DC or fPowerWait polls, and a timeout reports 007.
        aMode = IIf(pCinemaMode, ePJ_INFO_REQ.nNONE, ePJ_INFO_REQ.nPOWER_ON)
        If Not chkPJStatus(ePJ_INFO_REQ.nPOWER_ON2, aMode, True) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            pErrorCode = "007"
            pErrorCmmt = "Lamp On TimeOut!!"
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
        waitloop(5)
        If Not cmdTESTPAT_W100_FULL(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(5)
        ' The high-brightness command is serial-only. Both modes then send the constant-color
        ' command before the calibrator sets the LD driver.
        If Not pCinemaMode Then
            If Not cmdPIC_HIGH() Then formUpdate(eMainStatus.nERROR) : Exit Sub
            waitloop(1)
        End If
        If Not cmdUART_SET_CONST_COLOR(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(0.1)
        lbINFO.Text = "SET LD DRIVER..."
        If Not execLD_CALIB(IIf(pCinemaMode, "/CA=" & pLD_CALIB_DCGain.ToString, "/LV /CA")) Then formUpdate(eMainStatus.nERROR) : Exit Sub

        ' The flag is cleared before CANCEL is offered. Otherwise a cancel left over from an
        ' earlier run would end this aging on its first check.
        pAgingCancel = False

        btEXIT.Enabled = True
        btEXIT.Text = "CANCEL"

        ' Counts 900 down to 0, which is 901 passes of about one second each. The remaining
        ' seconds are shown, and a cancel is checked after each wait, leaving through nCANCEL.
        For i As Integer = LDAdj_Aging * 60 To 0 Step -1
            lbINFO.Text = "AGING(15min)..." & i.ToString & " sec"                        'INF003 2014/05/22

            waitloop(1)
            If pAgingCancel Then
                formUpdate(eMainStatus.nCANCEL)
                Exit Sub
            End If
        Next i

        ' After aging, the button goes back to a disabled EXIT, so the measurement and table steps
        ' cannot be cancelled.
        btEXIT.Enabled = False
        btEXIT.Text = "EXIT"
        lbINFO.Text = "READ COLOR SENSOR..."
        If Not execLD_CALIB(IIf(pCinemaMode, "/CR", "/LV /CR")) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        lbINFO.Text = "GEN LDY TABLE..."
        If Not execLD_CALIB(IIf(pCinemaMode, "/CSY", "/LV /CSY")) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        lbINFO.Text = "GEN LDB TABLE..."
        If Not execLD_CALIB(IIf(pCinemaMode, "/CSB", "/LV /CSB")) Then formUpdate(eMainStatus.nERROR) : Exit Sub

        ' The projector is powered off, then the code waits 2 seconds plus 15 seconds. Cinema mode
        ' asks the operator for an AC power cycle. Serial mode waits for idle or power-save and
        ' re-sends the stand-by setting.
        If Not cmdPOWER(False) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        lbINFO.Text = "PLEASE WAIT..."
        waitloop(15)

        If pCinemaMode Then
            MsgBox("Please AC power off -> AC power on!!" & vbCr & vbLf & "Wait stand-by mode!!", MsgBoxStyle.Information)
        Else
            lbINFO.Text = "CHECK STANDBY..."
            If Not chkPJStatus(ePJ_INFO_REQ.nIDLE, ePJ_INFO_REQ.nPWOER_SAVE, True) Then
                If pMainStatus = eMainStatus.nERROR Then Exit Sub
                MsgBox("Please set " & IIf(pCinemaMode, "", "normal ") & "stand-by mode!!", MsgBoxStyle.Information)
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            If Not cmdSTANDBY_MODE_TEMP_SET() Then formUpdate(eMainStatus.nERROR) : Exit Sub
            waitloop(2)
        End If
        lbINFO.Text = "CHECK STANDBY..."
        ' A final single idle poll guards the /DW memory write and the driver copy that end the
        ' adjustment.
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set " & IIf(pCinemaMode, "", "normal ") & "stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If
        waitloop(3)
        lbINFO.Text = "WRITE MEMORY..."
        If Not execLD_CALIB(IIf(pCinemaMode, "/DW", "/LV /DW")) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        If Not cmdUART_LD_DRV_COPY(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        formUpdate(eMainStatus.nOK)
    End Sub
    Private Sub btLS_COPY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same stand-by check as the other handlers, then only the driver memory copy command is
        ' sent.
        If MsgBox("stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK STANDBY..."
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If

        formUpdate(eMainStatus.nRUN)
        If Not cmdUART_LD_DRV_COPY(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        formUpdate(eMainStatus.nOK)
    End Sub
    Private Sub btSTORE_CENTER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSTORE_CENTER_DC.Click, btSTORE_CENTER.Click
        ' Handles both center buttons. Lens-home storing requires the lamp-on state on a single
        ' poll, with the same mode-dependent second state as the adjustment sequence.
        If MsgBox("Please adjust the lens to the center position!!", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK LAMP ON..."
        Dim aMode As ePJ_INFO_REQ
        aMode = IIf(pCinemaMode, ePJ_INFO_REQ.nNONE, ePJ_INFO_REQ.nPOWER_ON)
        If Not chkPJStatus(ePJ_INFO_REQ.nPOWER_ON2, aMode) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please lamp on!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If

        formUpdate(eMainStatus.nRUN)
        If Not cmdLV_LENS_HOME_POS_STORE(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(2)
        formUpdate(eMainStatus.nOK)
    End Sub
    Private Sub btDATA_READ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDATA_READ.Click
        Try
            If MsgBox("normal stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
            lbINFO.Text = "CHECK STANDBY..."
            If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
                If pMainStatus = eMainStatus.nERROR Then Exit Sub
                MsgBox("Please set normal stand-by mode!!", MsgBoxStyle.Information)
                formUpdate(eMainStatus.nIDLE)
                Exit Sub
            End If

            formUpdate(eMainStatus.nRUN)
            Dim aName As String
            ' The log name comes from the MODEL_DATE.ini template, with the model and current
            ' timestamp substituted. The parent folder is created if missing.
            aName = pLOGFile.Replace("MODEL", pModel).Replace("DATE", DateAndTime.Now.ToString("yyyyMMdd_HHmmss"))
            If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.GetParentPath(aName)) Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(aName))
            End If

            ' There are six slots in eHOUR_MODE order. PANEL is never filled here, so it is saved
            ' as 0.
            Dim aTime(eHOUR_MODE.nMAX_NUM_ - 1) As Long
            If Not cmdGET_HOUR_PJ(aTime(eHOUR_MODE.nLAMP), aTime(eHOUR_MODE.nFILTER), aTime(eHOUR_MODE.nPJ)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_DIFFUSER(False, aTime(eHOUR_MODE.nDIFFUSER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_PHOSPHER(False, aTime(eHOUR_MODE.nPHOSPHER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub

            Dim aSData As String
            aSData = ""
            ' The slots are joined with commas and no trailing comma. Phosphor 12, diffuser 30,
            ' lamp 100, filter 50, panel 0 and PJ 200 give "12,30,100,50,0,200".
            For i As Integer = 0 To aTime.Length - 1
                aSData &= aTime(i).ToString & IIf(i = aTime.Length - 1, "", ",")
            Next i
            If SetMyIniParam(aName, "DATA", "USAGE", aSData) = CHR_ERROR Then
                pErrorCode = "009"
                pErrorCmmt = "Log file writing was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            ' Each status label turns green once its section is saved, showing progress across the
            ' three sections.
            lbUSAGE.BackColor = Color.LightGreen
            waitloop(1)

            ' The 16 MCGD bytes are saved as 32 uppercase hex digits, two per byte. The four
            ' home-position bytes below become 8 digits. btDATA_WRITE_Click parses them back in
            ' pairs.
            Dim aMCGD(15) As Byte
            If Not cmdMCGD_CTL(False, aMCGD) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            aSData = ""
            For i As Integer = 0 To aMCGD.Length - 1
                aSData &= aMCGD(i).ToString("X02")
            Next i
            If SetMyIniParam(aName, "DATA", "MCGD", aSData) = CHR_ERROR Then
                pErrorCode = "009"
                pErrorCmmt = "Log file writing was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            lbCOLOR.BackColor = Color.LightGreen
            waitloop(1)

            Dim aHomePos(3) As Byte
            If Not cmdHOME_POS_CTL(False, aHomePos) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            aSData = ""
            For i As Integer = 0 To aHomePos.Length - 1
                aSData &= aHomePos(i).ToString("X02")
            Next i
            If SetMyIniParam(aName, "DATA", "HOMEPOS", aSData) = CHR_ERROR Then
                pErrorCode = "009"
                pErrorCmmt = "Log file writing was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            lbLENS_CENTER.BackColor = Color.LightGreen
            waitloop(1)
            MsgBox("Writing File: " & My.Computer.FileSystem.GetName(aName), MsgBoxStyle.Information)
            formUpdate(eMainStatus.nOK)
        Catch ex As Exception
            ' Any exception, including a failed folder creation, becomes code 001 with the
            ' exception message.
            pErrorCode = "001"
            pErrorCmmt = "Data Read Except.:" & ex.Message
            formUpdate(eMainStatus.nERROR)
        End Try
    End Sub
    Private Sub btDATA_WRITE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDATA_WRITE.Click
        Try
            ' Restores a log written by btDATA_READ_Click. Each section is written, read back and
            ' compared, and the section's label goes from yellow to green.
            If MsgBox("normal stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
            lbINFO.Text = "CHECK STANDBY..."
            If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
                If pMainStatus = eMainStatus.nERROR Then Exit Sub
                MsgBox("Please set normal stand-by mode!!", MsgBoxStyle.Information)
                formUpdate(eMainStatus.nIDLE)
                Exit Sub
            End If

            OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.GetParentPath(pLOGFile)
            ' The dialog opens in the log folder with filter 1. btEP_WRITE_Click uses filter 2 for
            ' memory images.
            OpenFileDialog1.FilterIndex = 1
            If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                lbINFO.Text = ""
                Exit Sub
            End If
            Dim aName As String
            aName = OpenFileDialog1.FileName

            formUpdate(eMainStatus.nRUN)

            Dim aSData As String
            aSData = GetMyIniParam(aName, "DATA", "USAGE")
            If aSData = CHR_ERROR Then
                pErrorCode = "008"
                pErrorCmmt = "Log file reading was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            Dim aSList() As String
            aSList = aSData.Split(",")
            ' The USAGE line must split into exactly six fields, matching nMAX_NUM_. Otherwise the
            ' code reports 008 before anything is written.
            If aSList.Length <> eHOUR_MODE.nMAX_NUM_ Then
                pErrorCode = "008"
                pErrorCmmt = "Log file reading was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            ' Lamp, PJ and filter hours go through cmdSET_HOUR_PJ, with the enum value as the
            ' sub-code. The text fields convert implicitly to the Long parameter, so a non-numeric
            ' field throws and ends up as code 002.
            If Not cmdSET_HOUR_PJ(eHOUR_MODE.nLAMP, aSList(eHOUR_MODE.nLAMP)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdSET_HOUR_PJ(eHOUR_MODE.nPJ, aSList(eHOUR_MODE.nPJ)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdSET_HOUR_PJ(eHOUR_MODE.nFILTER, aSList(eHOUR_MODE.nFILTER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_DIFFUSER(True, aSList(eHOUR_MODE.nDIFFUSER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_PHOSPHER(True, aSList(eHOUR_MODE.nPHOSPHER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            lbUSAGE.BackColor = Color.LightYellow
            waitloop(1)
            Dim aTime(eHOUR_MODE.nMAX_NUM_ - 1) As Long
            If Not cmdGET_HOUR_PJ(aTime(eHOUR_MODE.nLAMP), aTime(eHOUR_MODE.nFILTER), aTime(eHOUR_MODE.nPJ)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_DIFFUSER(False, aTime(eHOUR_MODE.nDIFFUSER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            If Not cmdHOUR_PHOSPHER(False, aTime(eHOUR_MODE.nPHOSPHER)) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            ' PANEL is skipped because it is never written. The other fields are compared with the
            ' hours read back. A stored 100 is written as 360000 seconds, and reading it back
            ' gives 360000 / 3600 = 100, which matches.
            For i As Integer = 0 To aTime.Length - 1
                If i <> eHOUR_MODE.nPANEL Then
                    If CDbl(aSList(i)) <> aTime(i) Then      'FIX004 2012/08/03
                        pErrorCode = "014"
                        pErrorCmmt = "Verify Error!!"
                        formUpdate(eMainStatus.nERROR)
                        Exit Sub
                    End If
                End If
            Next
            lbUSAGE.BackColor = Color.LightGreen
            waitloop(1)

            aSData = GetMyIniParam(aName, "DATA", "MCGD")
            If aSData = CHR_ERROR Then
                pErrorCode = "008"
                pErrorCmmt = "Log file reading was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            Dim aMCGD_IN(15), aMCGD_OUT(15) As Byte
            For i As Integer = 0 To aMCGD_IN.Length - 1
                ' Each byte is parsed from a two-character slice prefixed with "&H", so "7F"
                ' becomes 127. A string that is too short leaves a slice that cannot convert,
                ' which throws and is reported as 002.
                aMCGD_IN(i) = "&H" & Mid(aSData, i * 2 + 1, 2)
            Next i
            If Not cmdMCGD_CTL(True, aMCGD_IN) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            lbCOLOR.BackColor = Color.LightYellow
            waitloop(1)
            If Not cmdMCGD_CTL(False, aMCGD_OUT) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            For i As Integer = 0 To aMCGD_IN.Length - 1
                ' The device is read back and every byte must equal the value written, or the code
                ' reports 014.
                If aMCGD_IN(i) <> aMCGD_OUT(i) Then
                    pErrorCode = "014"
                    pErrorCmmt = "Verify Error!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
            Next
            lbCOLOR.BackColor = Color.LightGreen
            waitloop(1)

            aSData = GetMyIniParam(aName, "DATA", "HOMEPOS")
            If aSData = CHR_ERROR Then
                pErrorCode = "008"
                pErrorCmmt = "Log file reading was failure!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            Dim aHomePos_IN(3), aHomePos_OUT(3) As Byte
            For i As Integer = 0 To aHomePos_IN.Length - 1
                aHomePos_IN(i) = "&H" & Mid(aSData, i * 2 + 1, 2)
            Next i
            If Not cmdHOME_POS_CTL(True, aHomePos_IN) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            lbLENS_CENTER.BackColor = Color.LightYellow
            waitloop(1)
            If Not cmdHOME_POS_CTL(False, aHomePos_OUT) Then formUpdate(eMainStatus.nERROR) : Exit Sub
            For i As Integer = 0 To aHomePos_IN.Length - 1
                If aHomePos_IN(i) <> aHomePos_OUT(i) Then
                    pErrorCode = "014"
                    pErrorCmmt = "Verify Error!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
            Next
            lbLENS_CENTER.BackColor = Color.LightGreen
            waitloop(1)
            MsgBox("Please power on for usage data update!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nOK)
        Catch ex As Exception
            pErrorCode = "002"
            pErrorCmmt = "Data Write Except.:" & ex.Message
            formUpdate(eMainStatus.nERROR)
        End Try
    End Sub
    Private Sub btSN_WRITE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        formUpdate(eMainStatus.nRUN)

        If formSNWrite.ShowDialog <> Windows.Forms.DialogResult.OK Then
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End If

        formUpdate(eMainStatus.nOK)
    End Sub

    Private Sub btEP_READ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEP_READ.Click

        If MsgBox(IIf(pCinemaMode, "", "normal ") & "stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK STANDBY..."
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set " & IIf(pCinemaMode, "", "normal ") & "stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If

        formUpdate(eMainStatus.nRUN)

        Dim aMEMORY(127) As Byte
        If Not cmdUART_LD_DRV_OPEN(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        If Not cmdPJ_Memory_Read(aMEMORY, pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        If Not cmdUART_LD_DRV_CLOSE(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(1)

        lbINFO.Text = "FILE SAVE..."
        Try
            Dim aName As String
            aName = pBackUpFile.Replace("MODEL", pModel).Replace("DATE", DateAndTime.Now.ToString("yyyyMMdd_HHmmss"))
            If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.GetParentPath(aName)) Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(aName))
            End If

            ' With append set to False, an existing file of the same name is overwritten. The
            ' timestamp in the name normally keeps names distinct.
            My.Computer.FileSystem.WriteAllBytes(aName, aMEMORY, False)
            formUpdate(eMainStatus.nOK)
        Catch ex As Exception
            pErrorCode = "019"
            pErrorCmmt = "Memory Read Exception:" & ex.Message
            formUpdate(eMainStatus.nERROR)
        End Try
    End Sub

    Private Sub btEP_WRITE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEP_WRITE.Click
        ' Writes a saved memory image back. It checks the model and stand-by state, lets the
        ' operator pick a file, and validates the image's size and first two bytes before touching
        ' the device.
        If pCinemaMode Then
            If MsgBox("Target model is " & pModel & ". Correct?", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then
                MsgBox("Please Re-Start!!" & vbCr & vbLf & "[START] Button Click.", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If

        If MsgBox(IIf(pCinemaMode, "", "normal ") & "stand-by mode is OK?", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Cancel Then Exit Sub
        lbINFO.Text = "CHECK STANDBY..."
        If Not chkPJStatus(ePJ_INFO_REQ.nIDLE) Then
            If pMainStatus = eMainStatus.nERROR Then Exit Sub
            MsgBox("Please set " & IIf(pCinemaMode, "", "normal ") & "stand-by mode!!", MsgBoxStyle.Information)
            formUpdate(eMainStatus.nIDLE)
            Exit Sub
        End If
        OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.GetParentPath(pLOGFile)
        OpenFileDialog1.FilterIndex = 2
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            lbINFO.Text = ""
            Exit Sub
        End If

        lbINFO.Text = "FILE READ..."               'INF003 2014/05/22
        Dim aName As String
        Dim aMEMORY() As Byte
        Try
            aName = OpenFileDialog1.FileName
            aMEMORY = My.Computer.FileSystem.ReadAllBytes(aName)
            ' The image must be exactly 128 bytes, the same size cmdPJ_Memory_Read returns, or the
            ' code reports 017.
            If aMEMORY.Length <> 128 Then
                pErrorCode = "017"
                pErrorCmmt = "Bin file size error!!"
                formUpdate(eMainStatus.nERROR)
                Exit Sub
            End If
            If pLowPowerMode Then
                ' The expected pair of first bytes depends on pLowPowerMode. The error text shows
                ' them little-endian as byte1 * 256 + byte0, so a file starting with 34h, 12h
                ' reports Y=4660.
                If aMEMORY(0) <> 102 Or aMEMORY(1) <> 3 Then
                    pErrorCode = "020"
                    pErrorCmmt = "The file is incorrect(Y=" & (CInt(aMEMORY(&H1)) * 256 + CInt(aMEMORY(&H0))).ToString & ")!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
            Else
                If aMEMORY(0) <> 255 Or aMEMORY(1) <> 3 Then
                    pErrorCode = "020"
                    pErrorCmmt = "The file is incorrect(Y=" & (CInt(aMEMORY(&H1)) * 256 + CInt(aMEMORY(&H0))).ToString & ")!!"
                    formUpdate(eMainStatus.nERROR)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            pErrorCode = "018"
            pErrorCmmt = "Memory Write Exception:" & ex.Message
            formUpdate(eMainStatus.nERROR)
            Exit Sub
        End Try

        ' The image is written inside its own driver open/close pair, then the same memory copy
        ' that ends the adjustment sequence is sent.
        formUpdate(eMainStatus.nRUN)
        If Not cmdUART_LD_DRV_OPEN(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        If Not cmdPJ_Memory_Write(aMEMORY, pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        If Not cmdUART_LD_DRV_CLOSE(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(1)
        If Not cmdUART_LD_DRV_COPY(pCinemaMode) Then formUpdate(eMainStatus.nERROR) : Exit Sub
        waitloop(1)
        formUpdate(eMainStatus.nOK)
    End Sub

#Region "Sub Routine"
    ''' <summary>
    ''' Polls cmdPJ_INFO_REQ until the status byte equals mode_ or mode2_. It waits one second
    ''' between polls and counts down in lbINFO after the caller's text. Without wait_, it polls
    ''' once.
    ''' </summary>
    Private Function chkPJStatus(ByVal mode_ As ePJ_INFO_REQ, Optional ByVal mode2_ As ePJ_INFO_REQ = ePJ_INFO_REQ.nNONE, Optional ByVal wait_ As Boolean = False) As Boolean
        Dim aStatus As Integer
        Dim aRet As Boolean
        Dim aName As String
        Dim aMaxTime As Integer
        ' For example, wait_ True in cinema mode gives 300, so the countdown runs 300 to 0, which
        ' is 301 polls.
        aMaxTime = IIf(wait_, IIf(pCinemaMode, fPowerWait_DC, fPowerWait), 0)
        aName = lbINFO.Text
        ' When a countdown ends without a match, the operator is asked to retry. This happens even
        ' after a single non-waiting poll, and Yes repeats the full countdown.
        Do

            For i As Integer = aMaxTime To 0 Step -1
                ' The -2 sentinel remains when the query fails before a status is assigned. It
                ' matches no state, including nNONE at -1.
                aStatus = -2
                aRet = cmdPJ_INFO_REQ(aStatus, pCinemaMode)
                If mode_ = aStatus Then
                    Return True
                ElseIf mode2_ = aStatus Then
                    Return True
                End If

                lbINFO.Text = aName & i.ToString
                waitloop(1)
            Next i
        Loop While (MsgBox("STATUS TIMEOUT!!" & vbCr & vbLf & "RETRY NOW ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes)

        ' aRet reflects only the last query. If that query failed, the form goes to nERROR and
        ' callers exit quietly. If the link worked but the state was wrong, pMainStatus is
        ' unchanged, so callers show their own message.
        If Not aRet Then
            formUpdate(eMainStatus.nERROR)
        End If

        Return False
    End Function
    Private Function initDatafromFile() As Boolean
        ' Missing connection keys fall back to the defaults. Missing model lists, or any
        ' exception, make the whole load return False.
        initDatafromFile = True
        Try
            Dim aFileName As String
            aFileName = My.Application.Info.DirectoryPath & "\" & MyIniFile     'FIL004 2012/08/09

            pPJ_Port = GetMyIniParam(aFileName, "COMM", "PJ")
            If pPJ_Port = CHR_ERROR Then pPJ_Port = fDefPort

            pPJ_Baud = GetMyIniParam(aFileName, "COMM", "BAUDRATE")
            If pPJ_Baud = CHR_ERROR Then pPJ_Baud = fDefBaud

            If pIPAddress = "" Then
                pIPAddress = GetMyIniParam(aFileName, "COMM", "LAN")
                If pIPAddress = CHR_ERROR Then pIPAddress = fDefIP
            End If

            Dim aLanPort As String
            aLanPort = GetMyIniParam(aFileName, "LAN", "Port")
            If aLanPort = CHR_ERROR Then aLanPort = fDefLanPort
            ' Val reads a leading number and gives 0 for text that is not numeric, so "123x"
            ' becomes 123.
            pLan_Port = Val(aLanPort)

            ' If the first entry of a model list is CHR_ERROR, the whole load fails.
            pModelList = GetMyIniKeyNum(aFileName, "MODEL", "M", 1)
            If pModelList(0) = CHR_ERROR Then Return False

            pModelList_DC = GetMyIniKeyNum(aFileName, "MODEL_DC", "M", 1)
            If pModelList_DC(0) = CHR_ERROR Then Return False

        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function initDatatoFile() As Boolean
        ' Only the pair that matches the current mode is written: address and LAN port in cinema
        ' mode, port and baud otherwise.
        initDatatoFile = True
        Try
            Dim aFileName As String
            aFileName = My.Application.Info.DirectoryPath & "\" & MyIniFile

            If pCinemaMode Then
                If SetMyIniParam(aFileName, "COMM", "LAN", pIPAddress) = CHR_ERROR Then
                    Return False
                End If
                If SetMyIniParam(aFileName, "LAN", "Port", pLan_Port.ToString) = CHR_ERROR Then
                    Return False
                End If
            Else
                If SetMyIniParam(aFileName, "COMM", "PJ", pPJ_Port) = CHR_ERROR Then
                    Return False
                End If
                If SetMyIniParam(aFileName, "COMM", "BAUDRATE", pPJ_Baud) = CHR_ERROR Then
                    Return False
                End If
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The gain is read from the ini file next to the main calibrator path, even when the low-power
    ''' calibrator will run. A value that CSng cannot convert throws and returns False.
    ''' </summary>
    Private Function getLD_DCGain() As Boolean
        Try
            Dim aFileName As String
            aFileName = pLD_CALIB.Replace(".exe", ".ini")

            Dim aGain As String
            aGain = GetMyIniParam(aFileName, "CinemaGain", "Gain")
            If aGain = CHR_ERROR Then
                Return False
            End If
            pLD_CALIB_DCGain = CSng(aGain)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the calibrator with the given options and blocks until it exits, then reads its End.csv
    ''' verdict. The operator can retry after a failure, and pErrorCode and pErrorCmmt describe the
    ''' last failure.
    ''' </summary>
    Private Function execLD_CALIB(ByVal opt_ As String) As Boolean
        Dim aProcess As New Process
        Try
            Do

                Dim aCommand As String
                '---------------------------------------------------- INF003 2014/05/22
                aCommand = IIf(pLowPowerMode, pLD_CALIB_LOW, pLD_CALIB)
                pErrorCode = ""
                pErrorCmmt = ""

                ' The old result file is deleted first, so that a tool run that produces no file
                ' is not judged by an earlier run's result.
                If My.Computer.FileSystem.FileExists(pEND_CSV) Then
                    My.Computer.FileSystem.DeleteFile(pEND_CSV)
                End If

                Dim aPath As String
                aPath = My.Computer.FileSystem.GetParentPath(aCommand)

                ' Before each run, cinema mode stores the LAN port in the tool's LD_CALIB.ini, and
                ' serial mode overwrites the tool's model.ini with "1".
                If pCinemaMode Then
                    SetMyIniParam(aPath & "\LD_CALIB.ini", "LAN", "PORT", pLan_Port.ToString)
                Else
                    My.Computer.FileSystem.WriteAllText(aPath & "\model.ini", "1", False)       '2015/01/07
                End If

                aProcess.StartInfo.FileName = aCommand
                aProcess.StartInfo.Arguments = opt_
                aProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                aProcess.Start()
                ' WaitForExit blocks this handler until the tool finishes. A one-second wait
                ' follows before the result file is read.
                aProcess.WaitForExit()
                waitloop(1)

                Dim aSts As Boolean
                Dim aCode, aCmmt As String
                aSts = False
                aCode = ""
                aCmmt = ""
                ' An unreadable result reports 003. Answering Yes uses Continue Do to repeat the
                ' whole run, including deleting the result file again.
                If Not readEND_csv_(aSts, aCode, aCmmt) Then
                    pErrorCode = "003"
                    pErrorCmmt = "END.csv writing was failure!!"
                    If (MsgBox(pErrorCmmt & vbCr & vbLf & "RETRY NOW ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                        Continue Do
                    Else
                        Return False
                    End If
                End If
                ' A good result leaves the loop. A bad one reports 010 with the tool's own code
                ' and comment, and the loop repeats only when the operator answers Yes.
                If aSts Then Exit Do
                '----------------------------------------------------
                pErrorCode = "010"
                pErrorCmmt = "LS UNIT Adj. Error(" & aCode & ")"
                If (MsgBox(pErrorCmmt & vbCr & vbLf & aCmmt & vbCr & vbLf & "RETRY NOW ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes) Then
                    Return False
                End If
            Loop
            Return True

        Catch ex As Exception
            pErrorCode = "004"
            pErrorCmmt = "execLD_CALIB() Except." & ex.Message
            Return False
        Finally
            ' The Finally block releases the Process object on every path, including returns from
            ' inside the loop.
            aProcess.Close()
        End Try
    End Function

    ''' <summary>
    ''' dc_ selects the frame and the expected reply pattern. The connection itself is opened and
    ''' closed with pCinemaMode. Every caller passes pCinemaMode as dc_, so the two agree.
    ''' </summary>
    Private Function cmdUART_LD_DRV_OPEN(ByVal dc_ As Boolean) As Boolean            'FIX001 2012/05/31
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "01 DC 00 00 0C 00 00 01 00 06 00 A0 A5 31 32 33 34 CKS" 'SND002 2014/07/24
            aR = "21 DC xx xx 02 01 00 xx"
        Else
            [aS] = "01 DC 00 00 0C 00 00 03 00 06 00 A0 A5 31 32 33 34 CKS" 'SND002 2014/07/24
            aR = "21 DC xx xx 04 01 A1 A5 00 xx"
        End If
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    Private Function cmdUART_LD_DRV_CLOSE(ByVal dc_ As Boolean) As Boolean
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "01 DC 00 00 08 00 00 01 00 02 00 A0 A8 CKS" 'SND002 2014/07/24
            aR = "21 DC xx xx 02 01 00 xx"
        Else
            [aS] = "01 DC 00 00 08 00 00 03 00 02 00 A0 A8 CKS" 'SND002 2014/07/24
            aR = "21 DC xx xx 04 01 A1 A8 00 xx"
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Updates the status label, then sends the driver copy frame. The adjustment, copy and
    ''' memory-write sequences call it last.
    ''' </summary>
    Private Function cmdUART_LD_DRV_COPY(ByVal dc_ As Boolean) As Boolean '<------- 2011/04/12
        lbINFO.Text = "MEMORY COPY..."
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "01 DC 00 00 0D 00 00 01 00 07 00 A0 A9 31 32 33 34 01 CKS"       'SND002 2014/07/24
            aR = "21 DC xx xx 02 01 00 xx"
        Else
            [aS] = "01 DC 00 00 0D 00 00 03 00 07 00 A0 A9 31 32 33 34 01 CKS"       'SND002 2014/07/24
            aR = "21 DC xx xx 04 01 A1 A9 00 xx"
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try

    End Function

    ''' <summary>
    ''' Sends the read frame with a checksum computed here. It then receives the reply header plus
    ''' 128 data bytes and copies the data into buf, which is resized to 128 entries.
    ''' </summary>
    Private Function cmdPJ_Memory_Read(ByRef buf() As Byte, ByVal dc_ As Boolean) As Boolean
        lbINFO.Text = "MEMORY READ..."
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "01 DC 00 00 0E 00 00 83 00 08 00 A0 A7 00 00 00 00 00 80 CKS"     'SND002 2014/07/24
            aR = "21 DC xx xx xx 01 00"
        Else
            [aS] = "01 DC 00 00 0E 00 00 85 00 08 00 A0 A7 00 00 00 00 00 80 CKS"     'SND002 2014/07/24
            aR = "21 DC xx xx xx 01 A1 A7 00"
        End If

        Try
            ' The checksum is the byte sum of every token except the last "CKS", taken mod 256 and
            ' placed in the last slot. For example, a sum of 2F5h gives F5h.
            Dim aSum As Double
            aSum = 0.0
            Dim aCmdAry() As String
            aCmdAry = [aS].Split(" ")
            Dim aSendData As Byte()
            ReDim aSendData(aCmdAry.Length - 1)

            For i = 0 To aCmdAry.Length - 2
                aSendData(i) = CByte("&H" & aCmdAry(i))
                aSum += aSendData(i)
            Next i
            aSendData(aCmdAry.Length - 1) = CByte(aSum Mod 256)

            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not SendCommand_PJ(aSendData, fTimeOut, pCinemaMode) Then Return False
            aCmdAry = aR.Split(" ")
            ' ReDim takes an upper bound. With the 7-token serial pattern the buffer is 136 bytes:
            ' 7 header bytes, 128 data bytes, and one more byte that is not copied.
            ReDim aSendData(128 + aCmdAry.Length)
            ReDim buf(127)
            If Not GetResponce_PJ(aSendData.Length, fTimeOut, aSendData, pCinemaMode) Then Return False
            ' Header bytes are compared with the pattern, and "xx" tokens are skipped. A mismatch
            ' reports 108.
            For i = 0 To aCmdAry.Length - 1
                If aCmdAry(i).ToUpper <> "XX" Then
                    If aSendData(i) <> CByte("&H" & aCmdAry(i)) Then
                        pErrorCode = "108"
                        pErrorCmmt = "Ack Data is incorrect!!"
                        Return False
                    End If
                End If
            Next i
            For i = aCmdAry.Length To aCmdAry.Length + 128 - 1
                buf(i - aCmdAry.Length) = aSendData(i)
            Next i
        Catch ex As Exception
            pErrorCode = "110"
            pErrorCmmt = "PJ_Memory_Read Exception:" & ex.Message
            Return False
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The frame is the 19 header tokens, followed by the 128 image bytes and one checksum byte,
    ''' 148 bytes in all. Only the short acknowledgement is received and checked.
    ''' </summary>
    Private Function cmdPJ_Memory_Write(ByVal buf() As Byte, ByVal dc_ As Boolean) As Boolean
        lbINFO.Text = "MEMORY WRITE..."
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "01 DC 00 00 8E 00 00 01 00 88 00 A0 A6 00 00 00 00 00 80"     'SND002 2014/07/24
            aR = "21 DC xx xx 02 01 00 xx"
        Else
            [aS] = "01 DC 00 00 8E 00 00 03 00 88 00 A0 A6 00 00 00 00 00 80"     'SND002 2014/07/24
            aR = "21 DC xx xx 04 01 A1 A6 00 xx"
        End If

        Try
            Dim aSum As Double
            aSum = 0.0
            Dim aCmdAry() As String
            aCmdAry = [aS].Split(" ")
            Dim aSendData As Byte()
            ReDim aSendData(aCmdAry.Length + 128)

            For i = 0 To aCmdAry.Length - 1
                aSendData(i) = CByte("&H" & aCmdAry(i))
                aSum += aSendData(i)
            Next i
            For i = aCmdAry.Length To aSendData.Length - 2
                aSendData(i) = buf(i - aCmdAry.Length)
                aSum += aSendData(i)
            Next i
            ' The checksum sums both header and payload, mod 256. The ack buffer below is sized
            ' exactly to the pattern length.
            aSendData(aSendData.Length - 1) = CByte(aSum Mod 256)

            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not SendCommand_PJ(aSendData, fTimeOut, pCinemaMode) Then Return False
            aCmdAry = aR.Split(" ")
            ReDim aSendData(aCmdAry.Length - 1)
            If Not GetResponce_PJ(aSendData.Length, fTimeOut, aSendData, pCinemaMode) Then Return False
            For i = 0 To aCmdAry.Length - 1
                If aCmdAry(i).ToUpper <> "XX" Then
                    If aSendData(i) <> CByte("&H" & aCmdAry(i)) Then
                        pErrorCode = "108"
                        pErrorCmmt = "Ack Data is incorrect!!"
                        Return False
                    End If
                End If
            Next i
        Catch ex As Exception
            pErrorCode = "106"
            pErrorCmmt = "PJ_Memory_Write Exception:" & ex.Message
            Return False
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' dc_ picks the frame pair. Callers pass pCinemaMode.
    ''' </summary>
    Private Function cmdUART_SET_CONST_COLOR(ByVal dc_ As Boolean) As Boolean
        lbINFO.Text = "CONST COLOR OFF..."
        Dim [aS] As String
        Dim aR As String
        If Not dc_ Then
            [aS] = "03 C9 00 00 02 15 00 CKS"   '[ NC1101L-A ]
            aR = "23 C9 xx xx 02 15 00 xx"
        Else
            [aS] = "01 DC 00 00 09 00 00 03 00 03 00 80 04 00 CKS"   '[ NC1201L-A ]
            aR = "21 DC xx xx 04 01 81 04 00 xx"
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Sent in serial mode before waiting for idle, both in START and after the adjustment powers
    ''' the projector off.
    ''' </summary>
    Private Function cmdSTANDBY_MODE_TEMP_SET() As Boolean
        lbINFO.Text = "SET STAND-BY MODE..."  'INF003 2014/05/22
        Dim [aS] As String
        Dim aR As String
        [aS] = "01 CE 00 00 02 31 01 CKS"
        aR = "21 CE xx xx 02 31 00 xx"
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Unlike most helpers, the cinema variant is chosen when dc_ is True, in the If branch.
    ''' </summary>
    Private Function cmdTESTPAT_W100_FULL(ByVal dc_ As Boolean) As Boolean     'PWON004 2014/06/12
        lbINFO.Text = "SET RASTER100..."          'INF003 2014/05/22
        Dim [aS] As String
        Dim aR As String
        If dc_ Then
            [aS] = "03 CC 00 00 02 00 23 CKS"        'SND002 2014/07/24
            aR = "23 CC xx xx 02 00 00 xx"
        Else
            [aS] = "01 E2 00 00 04 07 FF FF FF CKS"  'FIX002 2012/0901
            aR = "21 E2 xx xx 01 00 xx"            'FIX009 2012/09/01
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    Private Function cmdPIC_HIGH() As Boolean
        lbINFO.Text = "HIGH BRIGHTNESS..."          'INF003 2014/05/22
        Dim [aS] As String
        Dim aR As String
        [aS] = "03 10 00 00 05 53 FF 00 00 00 CKS"   'FIX013 2012/10/10
        aR = "23 10 xx xx 02 00 00 xx"             'FIX013 2012/10/10
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' These frames carry a literal final byte instead of the "CKS" token. Status text shows which
    ''' direction was sent.
    ''' </summary>
    Private Function cmdPOWER(Optional ByVal on_ As Boolean = False) As Boolean
        Dim [aS] As String
        Dim aR As String
        If on_ Then
            lbINFO.Text = "POWER ON..."             'INF003 2014/05/22
            [aS] = "02 00 00 00 00 02"
            aR = "22 00 xx xx 00 xx"
        Else
            lbINFO.Text = "POWER OFF..."            'INF003 2014/05/22
            [aS] = "02 01 00 00 00 03"
            aR = "22 01 xx xx 00 xx"
        End If
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' Returns the status byte through mode_: index 10 of the cinema reply or index 6 of the serial
    ''' reply. Both lie within the 22-token reply patterns.
    ''' </summary>
    Private Function cmdPJ_INFO_REQ(ByRef mode_ As Integer, ByVal dc_ As Boolean) As Boolean         'DC 2014/05/22
        Dim [aS] As String
        Dim aR As String
        If dc_ Then
            [aS] = "00 85 00 00 01 01 CKS"
            aR = "20 85 xx xx 10 xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx"
        Else
            [aS] = "00 BF 00 00 01 02 C2"
            aR = "20 BF xx xx 10 02 xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx"
        End If
        Dim aStatus(0) As Byte
        aStatus(0) = &H0
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
            If dc_ Then
                mode_ = aStatus(10)
            Else
                mode_ = aStatus(6)
            End If
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Builds the name from reply bytes 5 through 36, at most 32 characters, and stops at the first
    ''' zero byte. chkPJStatus is not used, so the reply is accepted in any projector state.
    ''' </summary>
    Private Function cmdMODEL_NAME(ByRef name_ As String) As Boolean         'DC 2014/05/22
        lbINFO.Text = "GET MODEL NAME..."              'INF003 2014/05/22
        Dim [aS] As String
        Dim aR As String
        [aS] = "00 85 00 00 01 04 CKS"
        aR = "20 85 xx xx 20 xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx"

        Dim aStatus(0) As Byte
        aStatus(0) = &H0
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
            name_ = ""
            For i As Integer = &H5 To &H24
                If aStatus(i) = 0 Then Exit For
                name_ &= Chr(aStatus(i))
            Next
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' Hours become seconds and are sent as four little-endian bytes. 100 hours is 360000 seconds,
    ''' or 57E40h, sent as "40 7E 05 00". Status text goes to formUsage when its window handle
    ''' exists, otherwise to this form.
    ''' </summary>
    Public Function cmdHOUR_DIFFUSER(ByVal write_ As Boolean, ByRef data As Long) As Boolean       '[IN]  "03 8B 00 00 05 0E 64 00 00 00 CKS" -> "23 8B xx xx 02 0E 00 xx" 
        Dim [aS] As String                                                                          '[OUT] "03 9D 00 00 00 CKS" -> "23 9D xx xx 08 64 00 00 00 00 00 00 00 xx"
        Dim aR As String
        Dim aStatus(0) As Byte
        Dim aSec As Long
        aStatus(0) = &H0
        If write_ Then
            aSec = data * 3600
            If formUsage.IsHandleCreated Then
                formUsage.lbINFO.Text = "SET DIFFUSER..."                                         'INF003 2014/05/22
            Else                                                                                  'INF003 2014/05/22
                lbINFO.Text = "SET DIFFUSER..."                                                   'INF003 2014/05/22
            End If                                                                                'INF003 2014/05/22
            [aS] = "03 8B 00 00 05 0E "
            aR = "23 8B xx xx 02 0E 00 xx"
            [aS] &= (aSec And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H100) And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H10000) And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H1000000) And &HFF).ToString("X02") & " "
            [aS] &= "CKS"
        Else
            If formUsage.IsHandleCreated Then
                formUsage.lbINFO.Text = "GET DIFFUSER..."                                         'INF003 2014/05/22
            Else                                                                                  'INF003 2014/05/22
                lbINFO.Text = "GET DIFFUSER..."                                                   'INF003 2014/05/22
            End If                                                                                'INF003 2014/05/22
            [aS] = "03 9D 00 00 00 CKS"
            aR = "23 9D xx xx 08 xx xx xx xx xx xx xx xx xx"
        End If


        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If write_ Then
                If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Else
                If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
                ' Reply bytes 5 to 8 are rebuilt little-endian, then divided by 3600 and rounded
                ' away from zero, so 5400 seconds reads as 2 hours.
                data = aStatus(&H8)
                data = data * &H100 + aStatus(&H7)
                data = data * &H100 + aStatus(&H6)
                data = data * &H100 + aStatus(&H5)
                data = Math.Round(data / 3600, 0, MidpointRounding.AwayFromZero)
            End If
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Same encoding, rounding and status-label routing as cmdHOUR_DIFFUSER, but with its own read
    ''' command and write sub-code.
    ''' </summary>
    Public Function cmdHOUR_PHOSPHER(ByVal write_ As Boolean, ByRef data As Long) As Boolean       '[IN]  "03 8B 00 00 05 0F 64 00 00 00 CKS" -> "23 8B xx xx 02 0F 00 xx" 
        Dim [aS] As String                                                                          '[OUT] "03 9E 00 00 00 CKS" -> "23 9E xx xx 08 64 00 00 00 00 00 00 00 xx"
        Dim aR As String
        Dim aStatus(0) As Byte
        Dim aSec As Long
        aStatus(0) = &H0

        If write_ Then
            aSec = data * 3600
            If formUsage.IsHandleCreated Then                                                        'INF003 2014/05/22
                formUsage.lbINFO.Text = "SET PHOSPHER..."                                            'INF003 2014/05/22
            Else                                                                                     'INF003 2014/05/22
                lbINFO.Text = "SET PHOSPHER..."                                                      'INF003 2014/05/22
            End If
            [aS] = "03 8B 00 00 05 0F "
            aR = "23 8B xx xx 02 0F 00 xx"
            [aS] &= (aSec And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H100) And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H10000) And &HFF).ToString("X02") & " "
            [aS] &= ((aSec \ &H1000000) And &HFF).ToString("X02") & " "
            [aS] &= "CKS"
        Else
            If formUsage.IsHandleCreated Then                                                        'INF003 2014/05/22
                formUsage.lbINFO.Text = "GET PHOSPHER..."                                            'INF003 2014/05/22
            Else                                                                                     'INF003 2014/05/22
                lbINFO.Text = "GET PHOSPHER..."                                                      'INF003 2014/05/22
            End If
            [aS] = "03 9E 00 00 00 CKS"
            aR = "23 9E xx xx 08 xx xx xx xx xx xx xx xx xx"
        End If


        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If write_ Then
                If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Else
                If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
                data = aStatus(&H8)
                data = data * &H100 + aStatus(&H7)
                data = data * &H100 + aStatus(&H6)
                data = data * &H100 + aStatus(&H5)
                data = Math.Round(data / 3600, 0, MidpointRounding.AwayFromZero)
            End If
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' Reads one long reply and extracts three counters in seconds, converting each to whole hours.
    ''' </summary>
    Public Function cmdGET_HOUR_PJ(ByRef lamp_ As Long, ByRef filter_ As Long, ByRef pj_ As Long) As Boolean
        Dim [aS], aR As String                                                                'INF003 2014/05/22
        If formUsage.IsHandleCreated Then                                                   'INF003 2014/05/22
            formUsage.lbINFO.Text = "GET PJ HOUR..."                                        'INF003 2014/05/22
        Else                                                                                'INF003 2014/05/22
            lbINFO.Text = "GET PJ HOUR..."                                                  'INF003 2014/05/22
        End If                                                                              'INF003 2014/05/22

        ' The reply pattern has 5 fixed tokens, then 62h = 98 "xx" tokens, then one more, for 104
        ' tokens in total.
        [aS] = "03 8A 00 00 00 CKS"
        aR = "23 8A xx xx 62 "
        For i As Integer = 1 To &H62
            aR &= "xx "
        Next i
        aR &= "xx"

        Dim aStatus(0) As Byte
        aStatus(0) = &H0
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False


            lamp_ = 0
            filter_ = 0
            pj_ = 0

            ' Each counter is four little-endian bytes: lamp at 87 to 90, filter at 91 to 94, PJ
            ' at 99 to 102. The highest index is multiplied in first.
            For idx As Integer = 3 To 0 Step -1
                lamp_ = (lamp_ * &H100) + aStatus(idx + 87)
                filter_ = (filter_ * &H100) + aStatus(idx + 87 + 4)
                pj_ = (pj_ * &H100) + aStatus(idx + 87 + 8 + 4)
            Next

            lamp_ = Math.Round(lamp_ / 3600, 0, MidpointRounding.AwayFromZero)
            filter_ = Math.Round(filter_ / 3600, 0, MidpointRounding.AwayFromZero)
            pj_ = Math.Round(pj_ / 3600, 0, MidpointRounding.AwayFromZero)
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' data arrives in hours and is converted to seconds here. The enum's numeric value becomes the
    ''' sub-code byte, so nLAMP sends "02", nFILTER "03" and nPJ "05".
    ''' </summary>
    Public Function cmdSET_HOUR_PJ(ByVal mode_ As eHOUR_MODE, ByVal data As Long) As Boolean
        data = data * 3600
        If formUsage.IsHandleCreated Then                                                        'INF003 2014/05/22
            formUsage.lbINFO.Text = "SET PJ HOUR..."                                             'INF003 2014/05/22
        Else                                                                                     'INF003 2014/05/22
            lbINFO.Text = "SET PJ HOUR..."                                                       'INF003 2014/05/22
        End If
        Dim [aS] As String = "03 8B 00 00 05 " & CByte(mode_).ToString("X02") & " "
        Dim aR As String = "23 8B xx xx 02 " & CByte(mode_).ToString("X02") & " 00 xx"
        [aS] &= (data And &HFF).ToString("X02") & " "
        [aS] &= ((data \ &H100) And &HFF).ToString("X02") & " "
        [aS] &= ((data \ &H10000) And &HFF).ToString("X02") & " "
        [aS] &= ((data \ &H1000000) And &HFF).ToString("X02") & " "
        [aS] &= "CKS"
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' Writing appends every byte of data16 as a hex token, and callers pass 16. Reading replaces
    ''' the caller's array with a new 16-byte array filled from reply bytes 5 to 20.
    ''' </summary>
    Private Function cmdMCGD_CTL(ByVal write_ As Boolean, ByRef data16 As Byte()) As Boolean
        Dim [aS], aR As String
        Dim aStatus(0) As Byte
        Dim i As Integer
        aStatus(0) = &H0
        If write_ Then
            lbINFO.Text = "MCGD WRITE..."                    'INF003 2014/05/22
            [aS] = "01 FC 00 00 17 00 FD F8 01 10 00 00 "     'FIX003 2012/07/26
            aR = "21 FC xx xx 08 00 FD F8 01 10 00 00 00 xx"
            For i = 0 To data16.Length - 1
                [aS] &= data16(i).ToString("X02") & " "
            Next i
            [aS] &= "CKS"
        Else
            lbINFO.Text = "MCGD READ..."                   'INF003 2014/05/22
            [aS] = "01 FB 00 00 09 00 FD F8 01 10 00 00 00 00 CKS"        'FIX003 2012/07/26
            aR = "21 FB xx xx 10 xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx xx"
            ReDim data16(15)
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If write_ Then
                If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Else
                If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
                For i = 0 To data16.Length - 1
                    data16(i) = aStatus(i + 5)
                Next i
            End If
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' dc_ selects one of two unrelated frames, and the serial frame is the shorter one.
    ''' </summary>
    Private Function cmdLV_LENS_HOME_POS_STORE(ByVal dc_ As Boolean) As Boolean
        lbINFO.Text = "CENTER STORE..."              'INF003 2014/05/22
        Dim [aS] As String
        Dim aR As String
        If dc_ Then
            [aS] = "01 DE 00 00 04 A0 50 05 0A CKS"  'SND002 2014/07/24  
            aR = "21 DE xx xx 01 00 xx"
        Else
            [aS] = "01 CE 00 00 01 47 CKS"
            aR = "21 CE xx xx 02 47 00 xx"
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try

    End Function

    ''' <summary>
    ''' Same shape as cmdMCGD_CTL, with four bytes: a read fills reply bytes 5 to 8 into a new
    ''' array.
    ''' </summary>
    Private Function cmdHOME_POS_CTL(ByVal write_ As Boolean, ByRef data4 As Byte()) As Boolean
        Dim [aS], aR As String
        Dim aStatus(0) As Byte
        Dim i As Integer
        aStatus(0) = &H0
        If write_ Then
            lbINFO.Text = "HOME POS WRITE..."               'INF003 2014/05/22
            [aS] = "01 FC 00 00 0B 5C 00 FA 01 04 00 00 "     'FIX003 2012/07/26
            aR = "21 FC xx xx 08 5C 00 FA 01 04 00 00 00 xx"
            For i = 0 To data4.Length - 1
                [aS] &= data4(i).ToString("X02") & " "
            Next i
            [aS] &= "CKS"
        Else
            lbINFO.Text = "HOME POS READ..."                'INF003 2014/05/22
            [aS] = "01 FB 00 00 09 5C 00 FA 01 04 00 00 00 00 CKS"        'FIX003 2012/07/26
            aR = "21 FB xx xx 04 xx xx xx xx xx"
            ReDim data4(3)
        End If

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If write_ Then
                If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Else
                If Not sendCmd_PJ(pCinemaMode, [aS], aR, aStatus) Then Return False
                For i = 0 To data4.Length - 1
                    data4(i) = aStatus(i + 5)
                Next i
            End If
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' The Boolean overload only chooses between two fixed frames, and both expect the same reply.
    ''' A call with no argument resolves here and sends the second frame.
    ''' </summary>
    Private Function cmdLV_TESTPAT_MODE(Optional ByVal on_ As Boolean = False) As Boolean
        lbINFO.Text = "TESTPAT MODE..."           'INF003 2014/05/22
        Dim aMode_On, aMode_Out, [aS], aR As String
        aMode_On = "01 DC 00 00 0C 01 00 06 00 06 00 02 02 01 00 40 45 CKS"
        aMode_Out = "01 DC 00 00 0C 01 00 06 00 06 00 02 02 01 00 C0 C5 CKS"
        aR = "21 DC xx xx 07 01 03 02 01 00 00 xx xx"
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, IIf(on_, aMode_On, aMode_Out), aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
    ''' <summary>
    ''' Each color has its own fixed frame, and all four share one reply pattern. Any other value
    ''' returns False before the connection is opened.
    ''' </summary>
    Private Function cmdLV_TESTPAT_MODE(ByVal mode_ As eTestPatMode) As Boolean
        lbINFO.Text = "TESTPAT DISP..."           'INF003 2014/05/22
        Dim aR As String
        aR = "21 DC xx xx 07 01 03 0B 01 00 00 xx xx"
        Dim [aS] As String
        Select Case mode_
            Case eTestPatMode.nRed
                [aS] = "01 DC 00 00 0F 01 00 06 00 09 00 02 0B 04 00 23 70 17 00 BB CKS"
            Case eTestPatMode.nGreen
                [aS] = "01 DC 00 00 0F 01 00 06 00 09 00 02 0B 04 00 22 70 17 00 BA CKS"
            Case eTestPatMode.nBlue
                [aS] = "01 DC 00 00 0F 01 00 06 00 09 00 02 0B 04 00 24 70 17 00 BC CKS"
            Case eTestPatMode.nWhite
                [aS] = "01 DC 00 00 0F 01 00 06 00 09 00 02 0B 04 00 21 70 17 00 B9 CKS"
            Case Else
                Return False
        End Select

        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function

    ''' <summary>
    ''' The text is packed into exactly 16 bytes, one character code per byte, masked to 8 bits.
    ''' Longer input is truncated, and shorter input is padded with 00, so "AB" becomes "41 42"
    ''' followed by fourteen "00".
    ''' </summary>
    Public Function cmdSERIAL_NUMBER_SET(ByVal data As String) As Boolean
        Dim [aS], aR As String
        Dim aData As String
        aData = ""
        For i As Integer = 0 To 15
            If i < data.Length Then
                aData &= (Asc(Mid(data, i + 1, 1)) And &HFF).ToString("X02") & " "
            Else
                aData &= "00 "
            End If
        Next i
        [aS] = "01 DD 00 00 10 " & aData & "CKS"
        aR = "21 DD xx xx 01 00 xx"
        Try
            If Not ComOpen_PJ(pCinemaMode) Then Return False
            If Not sendCmd_PJ(pCinemaMode, [aS], aR) Then Return False
            Return True
        Finally
            ComClose_PJ(pCinemaMode)
        End Try
    End Function
#End Region
End Class
