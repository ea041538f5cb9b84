Imports System

Module modGlobalVariables

    Public Const sVersion = "1.0"

    Public VIN As String

    Public intParSaved As Integer

    Public blnF1F0Byte8Correct As Boolean

    Public gReflashStatus As Integer 'Used when reflashing engine module.
    'if 0 -- message that there was an error is displayed and reflash is cancelled.
    'if 1 -- reflash completed successfully.
    Public Const PASS As Integer = 1
    Public Const FAIL As Integer = 0

    'Interface Modes for QuickConnect
    Public gintConnectMode As Integer

    Public intFlashStatus As Integer

    Public gsAdapterVendorName As String
    Public glConnSpeed As Long

    Public aryDTCErrors(435) As Object
    Public aryExplainedErrors(435) As Object

    'Diagnostic Session Strings
    Public Const nDiagSessionDefault As Integer = &H1
    Public Const nDiagSessionWABCOEOL As Integer = &H60
    Public Const nDiagSessionMIRABEXProg As Integer = &H63

    'Diagnostic Modes (Extension of the Read and Write Data Identifier)
    Public Const bResetModeKeyOnOff As Integer = &H2
    Public Const bResetCAT2Storage As Integer = &H70

    'Access Mode
    Public Const nAccessModeWABCOEOL As Integer = &H61

    Structure DataIdentifier
        Dim HOB As Byte
        Dim LOB As Byte
        Dim intSize As Integer
    End Structure

    Structure WriteDataIdentifier
        Dim strHOB As String
        Dim strLOB As String
        Dim intSize As Integer
        Dim Data() As Byte
    End Structure

    Public DataID(0) As DataIdentifier

    Public WriteDataID(0) As WriteDataIdentifier
    Public gMemSize(2) As Byte
    Public gsMWPartNum As String
    Public bProgComp As Boolean
    Public gPartNumber As String
    Public gSWVersion As String
    Public gBarcode As String
    Public gVIN As String
    Public gintSWVerStatus As Integer
    Public gHexFileName As String
    Public gsPath As String

End Module
