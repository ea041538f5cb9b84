Imports System.Threading

''' <summary>
''' Progress window for one download; the whole transfer runs from the Load handler and the form
''' closes itself at the end.
''' </summary>
Public Class ProgramRadar

    Private Sub ProgramRadar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intTotalBytes As Integer = -1

        ' GetStatus mode 1 is read once, before the transfer starts, as the total byte count;
        ' modes 2 and 3 give bytes sent and percent.
        intTotalBytes = GetStatus(1)  'D100 Get status

        ' Launch BackgroundWorker1
        BackgroundWorker1.RunWorkerAsync()

        ' Load runs on the UI thread, so it polls every 100 ms and pumps messages with DoEvents
        ' until the worker sets bProgComp or a status reading fails.
        While bProgComp = False
            Thread.Sleep(100)
            Dim intNumBytesDownloaded As Integer = -1
            intNumBytesDownloaded = GetStatus(2)  'D100 Get status

            Dim intPercent As Integer = -1
            intPercent = GetStatus(3)

            frmMain.lblStatus.Text = "Number of bytes downloaded:  " & intNumBytesDownloaded & " of " & intTotalBytes & vbCr & vbCr & _
                "Percent complete:  " & intPercent & "%"

            Application.DoEvents()
            Me.Refresh()
            frmMain.Refresh()
            ' A negative status reading counts as a communication failure and marks the reflash as
            ' failed; it is reported once and polling stops.
            If intNumBytesDownloaded < 0 Or intPercent < 0 Then
                gReflashStatus = FAIL
                MsgBox("Communication Error")
                Exit While
            End If
        End While

        If gReflashStatus = FAIL Then
            frmMain.lblStatus.Text = "Error:  Unable to download parameters to the ECU."
            Application.DoEvents()
            Me.Refresh()
            frmMain.Refresh()
        End If
        Me.Close()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim intResult As Integer = -1

        intResult = RequestDownload(Len(gHexFileName), gHexFileName, gMemSize(0))
        intFlashStatus = intResult
        e.Result = intResult

        ' bProgComp is set on both paths, so the polling loop in Load always ends.
        If intFlashStatus < 0 Then
            gReflashStatus = FAIL
            bProgComp = True
            Exit Sub
        End If
        bProgComp = True
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Result < 0 Then
            gReflashStatus = FAIL
            MsgBox("FAILED:  Unable to download the parameters.")
            Me.Close()
            Exit Sub
        End If

        If gReflashStatus = PASS Then
        End If
        Me.Close()

        Exit Sub

    End Sub

End Class
