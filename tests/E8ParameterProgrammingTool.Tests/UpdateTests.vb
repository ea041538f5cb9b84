Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Runs the update as the program does, through frmMain shown in a run folder of its own, against
''' the adapter DLL's stand-in; each message box the program opens is closed by the test.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private ReadOnly runFolder As String = Path.Combine(Path.GetTempPath(), "E8Run" & Guid.NewGuid().ToString("N"))
    Private messageBoxesClosed As Integer

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(runFolder, "ECU"))
        Directory.CreateDirectory(Path.Combine(runFolder, "E8 File"))
        Environment.CurrentDirectory = runFolder
        ChooseAdapter("Test adapter")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' On the line each run is a process of its own; here its forms and connection are ended.
        Global.E8ParameterProgrammingTool.My.MyProject.Forms.frmMain = Nothing
        Global.E8ParameterProgrammingTool.My.MyProject.Forms.ProgramRadar = Nothing
        Global.E8ParameterProgrammingTool.Disconnect()
        Environment.CurrentDirectory = startFolder
        Directory.Delete(runFolder, True)
    End Sub

    Private Shared Sub ChooseAdapter(name As String)
        Using key = Registry.CurrentUser.CreateSubKey("Software\Solmeza MIRABEX\Solmeza MIRABEX PC Diagnostics")
            If name Is Nothing Then key.DeleteValue("Vendor", False) Else key.SetValue("Vendor", name)
        End Using
    End Sub

    Private Sub WriteFlashFile(ParamArray records As String())
        File.WriteAllLines(Path.Combine(runFolder, "E8 File", "NA_Flashware_DPL2_1_83_1_21-2460035052L.hex"), records)
    End Sub

    Private Sub WriteSoftwareVersion()
        File.WriteAllText(Path.Combine(runFolder, "ECU", "F100"), "E8SW_TEST_VERSION1")
    End Sub

    ' Four bytes of data at the given address, as one record of the flash file.
    Private Shared Function DataRecord(address As Integer) As String
        Dim bytes = {4, address \ 256, address Mod 256, 0, 1, 2, 3, 4}
        Return ":" & String.Concat(bytes.Select(Function(b) b.ToString("X2"))) & ((256 - bytes.Sum() Mod 256) Mod 256).ToString("X2")
    End Function

    ' Shows the main form, closing each message box and running duringRun on each tick; it then
    ' goes on pumping until at least messageBoxes message boxes have been closed.
    Private Function ShowMainForm(Optional duringRun As Action = Nothing, Optional messageBoxes As Integer = 0) As frmMain
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    duringRun?.Invoke()
                                    ' The last one opened, as one may open over another.
                                    Dim box = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(open) open.Modal)
                                    If box IsNot Nothing Then
                                        box.Close()
                                        messageBoxesClosed += 1
                                    End If
                                End Sub
        closer.Start()
        Dim form As frmMain = Global.E8ParameterProgrammingTool.My.MyProject.Forms.frmMain
        form.Show()
        Dim deadline = Now.AddSeconds(10)
        While messageBoxesClosed < messageBoxes AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        closer.Dispose()
        Return form
    End Function

    Private Shared Sub AssertRecorded(appName As String, version As Integer)
        Using key = Registry.LocalMachine.OpenSubKey("Software\AppReg")
            Assert.Equal(appName, key.GetValue("AppName"))
            Assert.Equal(version, key.GetValue("Version"))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateDownloadsTheFlashFileAndRecordsPass()
        WriteFlashFile(":020000040002F8", ":080000000102030405060708D4", ":04000800A1A2A3A46A", ":04001000B1B2B3B422", ":00000001FF")
        WriteSoftwareVersion()

        Dim form = ShowMainForm()

        Assert.Equal(0, messageBoxesClosed)
        Assert.Equal("E8 Parameter Programming Tool 1.0", form.Text)
        Assert.Equal("Completed and Pass", form.btnStartProcess.Text)
        Assert.Equal("Continue", form.btnCloseProcess.Text)
        AssertRecorded("pass", 1)
        Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8, &HA1, &HA2, &HA3, &HA4, &HFF, &HFF, &HFF, &HFF, &HB1, &HB2, &HB3, &HB4},
                     File.ReadAllBytes(Path.Combine(runFolder, "ECU", "flash.bin")))
        Dim bcd = Function(n As Integer) CByte(((n Mod 100) \ 10) * 16 + n Mod 10)
        Assert.Equal(New Byte() {0, 1, bcd(Today.Year), bcd(Today.Month), bcd(Today.Day), Asc("T"), Asc("L"), Asc("B"), Asc("X")},
                     File.ReadAllBytes(Path.Combine(runFolder, "ECU", "F1FD")))

        form.btnCloseProcess.PerformClick()

        Assert.True(form.IsDisposed)
        Assert.True(Global.E8ParameterProgrammingTool.Disconnect() < 0)
    End Sub

    <Fact>
    Public Sub MissingFlashFileIsReportedAndRecordedAsFail()
        ShowMainForm()

        Assert.Equal(1, messageBoxesClosed)
        AssertRecorded("fail", 0)
    End Sub

    <Fact>
    Public Sub NoAdapterChosenRecordsFail()
        WriteFlashFile(":0400000001020304F2", ":00000001FF")
        WriteSoftwareVersion()
        ChooseAdapter(Nothing)

        ShowMainForm()

        AssertRecorded("fail", 0)
        Assert.False(File.Exists(Path.Combine(runFolder, "ECU", "flash.bin")))
    End Sub

    <Fact>
    Public Sub EcuWithoutSoftwareVersionRecordsFail()
        WriteFlashFile(":0400000001020304F2", ":00000001FF")

        ShowMainForm()

        AssertRecorded("fail", 0)
        Assert.False(File.Exists(Path.Combine(runFolder, "ECU", "flash.bin")))
    End Sub

    <Fact>
    Public Sub FlashFileWithBadChecksumIsRefusedAndRecordsFail()
        WriteFlashFile(":0400000001020304F2", ":0400040005060708DD", ":00000001FF")
        WriteSoftwareVersion()

        ShowMainForm()

        AssertRecorded("fail", 0)
        Assert.False(File.Exists(Path.Combine(runFolder, "ECU", "F1FD")))
    End Sub

    <Fact>
    Public Sub RefusedSecurityAccessStopsTheUpdateBeforeTheDownload()
        WriteFlashFile(":0400000001020304F2", ":00000001FF")
        WriteSoftwareVersion()
        Directory.CreateDirectory(Path.Combine(runFolder, "ECU", "F1FD"))

        ShowMainForm()

        AssertRecorded("fail", 0)
        Assert.False(File.Exists(Path.Combine(runFolder, "ECU", "flash.bin")))
    End Sub

    <Fact>
    Public Sub RefusedDownloadIsReportedAndRecordedAsFail()
        WriteFlashFile(":0400000001020304F2", ":00000001FF")
        WriteSoftwareVersion()
        Directory.CreateDirectory(Path.Combine(runFolder, "ECU", "flash.bin"))

        ShowMainForm()

        ' "FAILED:  Unable to download the parameters.", then the two that close the program.
        Assert.Equal(3, messageBoxesClosed)
        AssertRecorded("fail", 0)
    End Sub

    <Fact>
    Public Sub ConnectionLostDuringTheDownloadIsReportedOnce()
        WriteFlashFile(Enumerable.Range(0, 20).Select(Function(i) DataRecord(4 * i)).Concat({":00000001FF"}).ToArray())
        WriteSoftwareVersion()
        Dim lost As Boolean

        ShowMainForm(Sub()
                         If Not lost AndAlso Global.E8ParameterProgrammingTool.GetStatus(2) > 0 Then
                             lost = True
                             Global.E8ParameterProgrammingTool.Disconnect()
                         End If
                     End Sub, 4)

        ' "Communication Error", the two that close the program and, once the adapter gives the
        ' transfer up, "FAILED:  Unable to download the parameters."
        Assert.True(lost)
        Assert.Equal(4, messageBoxesClosed)
        AssertRecorded("fail", 0)
    End Sub
End Class
