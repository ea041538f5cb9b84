' Runs an unattended reflash of an E8 ECU from a hex file kept in an "E8 File" folder under the
' current directory, and records the outcome in the registry. Form load clicks the start button,
' which checks the file, connects through the adapter and reads the software version, then clicks
' the step-two button, which initializes the download, gains security access and shows
' ProgramRadar. Every stage reports through the shared gReflashStatus global: each step sets it to
' FAIL, and later steps and the load handler read it to choose messages, button text and the
' registry values.
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' Rebuilds gHexFileName from gsPath and fills gMemSize before flashing. Callers read the
    ''' outcome from gReflashStatus, not from the Integer return value.
    ''' </summary>
    Public Function StartReflashProcess() As Integer

        ' Update the file name based on the directory the application is started from
        gHexFileName = gsPath + "\E8 File\" & "NA_Flashware_DPL2_1_83_1_21-2460035052L.hex"
        ' Blocks , Lower, Upper
        gMemSize(0) = 0
        gMemSize(1) = 1
        gMemSize(2) = 116
        StartActualFlashing()

    End Function
    ''' <summary>
    ''' Runs initialize, security access and programming in that order. A failure at any stage sets
    ''' gReflashStatus to FAIL and updates lblStatus.
    ''' </summary>
    Public Function StartActualFlashing() As Integer
        '
        Dim lReply As Integer = -1
        Dim sFileName As String
        '
        sFileName = gHexFileName
        '
        If btnStart.Text = "Start Flash" Then
            '
            bProgComp = False
            '
            lblStatus.Text = "Initializing file for download.  Please wait 30 seconds for programming to begin..."
            ' The handler runs on the UI thread, so the label is repainted by hand before the long
            ' blocking InitializeDownload call.
            Me.Refresh()
            '
            lReply = InitializeDownload(Len(sFileName), sFileName)
            '
            If lReply < 0 Then
                gReflashStatus = FAIL
                lblStatus.Text = "Unable to initialize the file for application download." & Chr(13) & Chr(13) & _
                                 "Please power down, close this program, and start again."
            Else
                lblStatus.Text = "Initialized file for application download."
                '
                lblStatus.Text = "Gaining Security Access..."
                Me.Refresh()
                '
                lReply = GainSecurityAccess_E8(&H2)
                '
                Application.DoEvents()
                ' Pumps pending messages, then pauses one second after security access before the
                ' result is checked.
                System.Threading.Thread.Sleep(1000)
                '
                If lReply < 0 Then
                    ' Use a common variable to indicate error regardless of its source
                    gReflashStatus = FAIL
                    lblStatus.Text = "Unable to gain security access to ECU." & Chr(13) & Chr(13) & _
                                     "Please power down, close this program, and start again."
                    ' Leaves the caption as "Start Flash", so the Close branch is not reached on
                    ' this path.
                    Exit Function
                    '
                End If
                '
                lblStatus.Text = "Flashing Application Software..."
                Me.Refresh()
                ' Show returns without waiting for ProgramRadar to close. intFlashStatus is read
                ' after the 500 ms pause below.
                ProgramRadar.Show()
                btnStart.Text = "Close"
                Me.Refresh()
                '
                System.Threading.Thread.Sleep(500)
                Me.Refresh()

                ' Any value other than 119 marks the flash as failed. Otherwise gReflashStatus
                ' keeps whatever earlier steps left in it.
                If intFlashStatus <> 119 Then
                    gReflashStatus = FAIL
                End If

            End If

        Else
            'button is "Close", so close program
            Me.Close()
        End If

    End Function
    Private Sub btnStartStep2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStep2.Click
        '
        lblStatus.Text = "Starting download of software application to radar."
        StartReflashProcess()
        System.Threading.Thread.Sleep(500)
        '
        If gReflashStatus <> PASS Then
            ' On failure the user sees two messages and the form closes, so no further step runs.
            MsgBox("A failure occurred during reflash. Please power down vehicle in order to try again.")
            MsgBox("This program will now close.  Ensure vehicle was reset, then restart this program.")
            Me.Close()
        Else
            lblStatus.Text = "E8 programming successful. Please wait for parameters to save..."
            Me.Refresh()
            lblStatus.Text = "E8 programming complete"
            Me.Refresh()
            btnStartProcess.Text = "COMPLETE"
            btnStartProcess.Enabled = False
            '
            If gReflashStatus = FAIL Then
                Me.TopMost = False
                MsgBox("It appears that there were issues saving the parameter file." & Chr(13) & Chr(13) & _
                    "Power down the E8 ECU and wait 10 seconds.")
                Me.Close()
            End If
        End If
        '
    End Sub
    '
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set up APPREG variables
        Dim rkey As RegistryKey

        ' Creates HKLM\SOFTWARE\AppReg with neutral values before flashing. The same keys are
        ' overwritten with pass or fail below, so writing to that hive must be permitted.
        rkey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
        rkey.CreateSubKey("AppReg").Close()
        rkey.Close()
        rkey = Registry.LocalMachine.OpenSubKey("Software\AppReg", True)
        rkey.SetValue("AppName", "RegApp")
        rkey.SetValue("Version", 2)
        rkey.Close()

        '
        btnCloseProcess.Enabled = False
        '
        gReflashStatus = PASS
        Me.Text = Me.Text & " " & sVersion
        ' The registry result and the button captions below are chosen from gReflashStatus as it
        ' stands after this call.
        btnStartProcess.PerformClick()
        '
        If gReflashStatus = FAIL Then
            rkey = Registry.LocalMachine.OpenSubKey("Software\AppReg", True)
            ' Set the value
            rkey.SetValue("AppName", "fail")
            rkey.SetValue("Version", 0)
            rkey.Close()
            btnStartProcess.Text = "Completed but fail "
            btnCloseProcess.Enabled = True
            btnCloseProcess.Text = "Close"
        ElseIf gReflashStatus = PASS Then
            rkey = Registry.LocalMachine.OpenSubKey("Software\AppReg", True)
            ' Set the value
            rkey.SetValue("AppName", "pass")
            rkey.SetValue("Version", 1)
            rkey.Close()
            btnStartProcess.Text = "Completed and Pass"
            btnCloseProcess.Enabled = True
            btnCloseProcess.Text = "Continue"
        End If

    End Sub
    '
    Private Sub btnCloseProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseProcess.Click
        Dim lReply As Integer = -1
        ' Disconnects from the adapter before the form closes.
        lReply = Disconnect()
        If lReply >= 0 Then
        End If
        Me.Close()
    End Sub
    '
    Private Sub btnStartProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartProcess.Click
        btnStartProcess.Enabled = False
        '
        gsPath = CurDir()
        gHexFileName = gsPath + "\E8 File\" & "NA_Flashware_DPL2_1_83_1_21-2460035052L.hex"
        '
        If FileExists(gHexFileName) = False Then
            MsgBox("NA_Flashware_DPL2_1_83_1_21-2460035052L.hex file to download to E8 ECU not found in same directory as this application.")
            gReflashStatus = FAIL
            ' FAIL is set before closing so the load handler writes the fail values to the
            ' registry.
            Me.Close()
        Else
            '
            lblStatus.Text = "Connecting to E8 ECU..."
            Me.Refresh()
            '
            ConnectToECU()
            '
            If gReflashStatus <> PASS Then
                MsgBox("Errors connecting to ECU.  Please check connections, cycle power, and begin again.")
            Else
                lblStatus.Text = "Connected to E8."
                Me.Refresh()
                btnStartStep2.PerformClick() 'allows me to "shortcut" the 3 steps to one step
            End If
            '
        End If
        '
    End Sub
    '
    Function ConnectToECU() As Boolean
        Dim lReply As Long
        Dim i As Integer
        '
        Dim sVendor As String = Get_LastVendor()
        If sVendor = "" Then
            MsgBox("Ensure that adapter is selected in COM Port settings.", , "Communication Error")
            Return (False)
        End If
        ' Connection settings go into globals first because Connect is given them from there.
        glConnSpeed = 250
        gsAdapterVendorName = sVendor
        gintConnectMode = 3 '- For KWP
        ' Reset to PASS so that only a failure in this call can change the status.
        gReflashStatus = PASS
        '
        lReply = -1
        ' The string length is passed alongside the vendor name.
        lReply = Connect(Len(gsAdapterVendorName), gsAdapterVendorName, CInt(glConnSpeed), gintConnectMode)
        '
        If lReply < 0 Then
            gReflashStatus = 2
            MsgBox("Unable to connect to adapter.")
            Return (False)
        End If
        '
        lReply = -1
        '
        ' ====================================================================
        '
        Dim abySwVersion(31) As Byte
        '
        lReply = -1
        ' The first element is passed as the start of the 32-byte buffer. The loop below copies 18
        ' bytes, the same count given as the first argument.
        lReply = ReadDataByID(18, abySwVersion(0), 241, 0)

        If lReply < 0 Then
            MsgBox("Unable to read ECU information (SW Version Name).")

            gReflashStatus = FAIL
        Else
            ' gSWVersion is cleared first, so a further call holds only the version it reads.
            gSWVersion = ""
            For i = 0 To 17
                ' Each byte becomes one character, e.g. 65 becomes "A".
                gSWVersion = gSWVersion & Chr(abySwVersion(i))
            Next
        End If


    End Function

    Private Sub btnConnectToRadar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnectToRadar.Click
        ' Runs the same connection and version read as the automatic flow, on demand.
        Call ConnectToECU()
    End Sub



    Private Sub btnReadVIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadVIN.Click
    End Sub

    Private Sub btnConnectPart2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnectPart2.Click
    End Sub
End Class
